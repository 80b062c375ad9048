/*
 * Pairs an item identifier with the time that item last changed.
 */
using System;

namespace Model
{
    public class BasicItemData
    {
        public Int32 ItemId { get; set; }
        public DateTime WhenLastChanged { get; set; }
    }
}
