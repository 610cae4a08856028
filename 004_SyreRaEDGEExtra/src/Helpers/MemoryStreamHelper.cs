/*
 * A MemoryStream subclass that carries a free string Tag, plus three int-backed enums with one or
 * two fixed members each.
 */
using SyreRa.EDP.Exceptions;
using SyreRa.EDP.Ink;
using System;
using System.IO;

namespace SyreRa.EDGE.Extra.Helpers
{
    public class TagMemoryStream : MemoryStream
    {
        public String Tag { get; set; }
    }

    public enum PersistenceFormat : int
    {
        
        Gif = 0
    }



    public enum StrokeStatus : int
    {
        PenDown = 0,
        PenUp = 1
    }

    public enum CompressionMode : int {
        Maximum = 0
    }
}
