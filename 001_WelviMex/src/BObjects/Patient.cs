/*
 * Holds a patient's name, first name, optional birth date and TpsId, all settable after
 * construction.
 */
using System;

namespace WelviMex.BObjects
{
    public class Patient
    {
        public string Name { get; set; }
        public string FirstName { get; set; }
        public DateTime? DateOfBirth { get; set; }
        public string TpsId { get; set; }

        /// <summary>
        /// Every argument defaults to an empty string, and DateOfBirth stays null.
        /// </summary>
        public Patient(string name = "", string firstName = "", string tpsId = "")
        {
            Name = name;
            FirstName = firstName;
            TpsId = tpsId;
        }
    }
}
