/*
 * Holds a site's name, fixed at construction, and an untyped controller list that starts empty and
 * that callers fill through the list the property returns.
 */
namespace Torlelio.Seldatix.Configuration
{
    public class Site
    {
        private string name;
        private System.Collections.ArrayList controllers;
        public Site(string name)
        {
            this.name = name;
            this.controllers = new System.Collections.ArrayList();
        }

        public string SiteName
        {
            get { return name; }
        }

        public System.Collections.ArrayList Controllers
        {
            get { return controllers; }
        }
    }
}
