/*
 * A keyed section holding a list of text lines; Content cannot be replaced, but its list can be
 * edited.
 */
using System.Collections.Generic;

namespace WelviMex
{
    public class TpsSection
    {
        public string Key { get; set; }
        public IList<string> Content
        {
            get
            {
                return content;
            }
        }
        private IList<string> content = new List<string>();
    }
}
