/*
 * Holds one attachment's name, content bytes, size and an anonymous-visibility flag.
 */
using System;

namespace Model
{

    public class Attachment
    {
        public string AttachmentName { get; set; }
        public bool Available2Anonymous { get; set; }
        public Int32 AttachmentSize { get; set; }
        public byte[] AttachmentImage { get; set; }

    }
}
