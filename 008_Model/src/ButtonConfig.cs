/*
 * Describes one configurable button: its caption, tooltip, action with a parameter, and a day
 * count for new items.
 */
using System;

namespace Model
{
    public class ButtonConfig
    {
        public string Caption { get; set; }
        public string Tooltip { get; set; }
        public Enums.ButtonAction Action { get; set; }
        public string ActionParameter { get; set; }
        public int NumberOfDaysForNew { get; set; }
    }
}
