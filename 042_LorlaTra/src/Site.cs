/*
 * Two types for XML serialization of sites. Site holds a name, IP and port, plus a login flag left
 * out of the XML, and SiteList wraps an array of sites built from a Hashtable. Site's ToString
 * lists public fields found by reflection.
 */
using System;
using System.Reflection;
using System.Xml.Serialization;

namespace LorlaTra
{
    [Serializable()]
    public class SiteList
    {
        /// <summary>
        /// XmlElement on the array writes each Site as its own element directly under SiteList,
        /// with no wrapping array element.
        /// </summary>
        [XmlElement(typeof(Site))]
        public Site[] Sites;

        public SiteList()
        {
        }

        /// <summary>
        /// Null input leaves Sites null. Every key must be a string and every value a Site, or the
        /// casts throw; the array follows Hashtable enumeration order, not insertion order.
        /// </summary>
        public SiteList(System.Collections.Hashtable htSites)
        {
            if (htSites != null)
            {
                Sites = new Site[htSites.Count];

                int iCtr =0 ;
                foreach (string strKey in htSites.Keys)
                {
                    Sites[iCtr++] = (Site)htSites[strKey];
                }
            }
        }
    } 

    [Serializable()]
    public class Site
    {
        // Properties or variables
        private string strSiteName;
        private string strSiteIP;
        private int iPortNo;
        private bool bLoggedIn;

        public string SiteName
        {
            get
            {
                return strSiteName;
            }
            set { strSiteName = value; }
        }

        public string SiteIP
        {
            get
            {
                return strSiteIP;
            }
            set { strSiteIP = value; }
        }

        public int PortNo
        {
            get
            {
                return iPortNo;
            }
            set { iPortNo = value; }
        }

        // Excluded from XML serialization
        [XmlIgnore]
        public bool LoggedIn
        {
            get
            {
                return bLoggedIn;
            }
            set { bLoggedIn = value; }
        }

        /// <summary>
        /// Looks up a type by name and falls back to this object's type. GetFields with no
        /// arguments returns only public fields, and each printed number is the array position plus
        /// one, so skipped special-name fields leave gaps.
        /// </summary>
        public override string ToString()
        {
            String retVal = "";
            Type refType = Type.GetType("AlertConsole.Site") ?? this.GetType();
            FieldInfo[] fields = refType.GetFields();
            for (int i = 0; i < fields.Length; i++)
            {
                if (!(fields[i].IsSpecialName))
                {
                    retVal += "\r\n\t[" + (i + 1) + "] " + fields[i].Name + ": " + fields[i].GetValue(this);
                }
            }
            return retVal;
        }

        /// <summary>
        /// XmlSerializer needs this public parameterless constructor; its values stay for any
        /// element missing from the XML.
        /// </summary>
        public Site()
        {
            this.strSiteName = "";
            this.strSiteIP = "";
            this.iPortNo = -1;
            this.bLoggedIn = false;
        }

        public Site(string pstrSiteName, string pstrSiteIP, int piPortNo, bool pbLoggedIn)
        {
            this.strSiteName = pstrSiteName;
            this.strSiteIP = pstrSiteIP;
            this.iPortNo = piPortNo;
            this.bLoggedIn = pbLoggedIn;
        }
    } 
}
