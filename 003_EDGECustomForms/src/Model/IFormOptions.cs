/*
 * Declares how to read and write string user options, each looked up by a string key.
 */
using SyreRa.EDGE;
using SyreRa.EDGE.Forms;
using System;

namespace EDGE.CustomForms.Model
{
    public interface IFormOptions
    {
        String GetUserOption(String key);
        void SetUserOption(String key, String value);
    }
}
