/*
 * Carries a DateTime with a flag telling whether it holds a valid value; new instances start
 * invalid.
 */
using System;
using Act.UI;
using Act.UI.Core;
using KWKReg;

namespace NoAssociatedContacts
{
    public class DateTimeReturn
    {
        public bool IsValidDateTime { get; set; }

        /// <summary>
        /// Holds default(DateTime), which is DateTime.MinValue, until assigned.
        /// </summary>
        public DateTime DateTimeValue { get; set; }

        public DateTimeReturn()
        {
            IsValidDateTime = false;
        }
    }
}
