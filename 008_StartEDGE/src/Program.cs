/*
 * Launches EDGE.exe from an EDGE folder under the working directory, or prints an error and waits
 * for ENTER if it is missing.
 */
using System;
using System.Diagnostics;
using System.IO;

namespace Start_EDGE
{
    class Program
    {
        static void Main(string[] args)
        {
            // Resolved against the current working directory, not the program's own folder.
            string EdgePath = Path.Combine(Environment.CurrentDirectory, "EDGE\\EDGE.exe");

            if(File.Exists(EdgePath))
            {
                // Launch Edge
                Process.Start(EdgePath);
            }
            else
            {
                Console.WriteLine("Error: Unable to find EDGE executable");
                Console.WriteLine("Press ENTER to close this window");
                // Keeps the console window open until ENTER so the error stays readable.
                Console.ReadLine();
            }
        }
    }
}
