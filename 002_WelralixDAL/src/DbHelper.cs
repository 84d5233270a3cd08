/*
 * Formats a date as a #-delimited, month-first literal for SQL text.
 */
using System;

namespace Welralix.DAL
{
    public class DbHelper
    {
        public static string DateToDbString(DateTime inputDate)
        {
            return $"#{inputDate:MM/dd/yyyy}#";
        }
    }
}
