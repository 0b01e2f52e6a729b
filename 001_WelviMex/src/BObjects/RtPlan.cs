/*
 * Groups a plan's date, comment, patient and list of fields into one settable holder.
 */
using System;
using System.Collections.Generic;

namespace WelviMex.BObjects
{
    public class RtPlan
    {
        public DateTime PlanDate { get; set; }
        public string Comment { get; set; }
        public Patient PlanPatient { get; set; }
        public IList<Field> FieldsList { get; set; }
    }
}
