using System;
using System.Reflection;
using System.Xml;
using Jalvanor.Constants.NBM;

namespace Jalvanor.Setup.NBM
{
    /// <summary>
    /// Base of the device setups. The setup content is stored as one child element per
    /// setup property (CSetup520, CSetupRM2) in the setup element of an .nbc file.
    /// </summary>
    public abstract class CSetup
    {
        #region Protected Variables
        protected teNBM m_eSetupAssignment = teNBM.csSetupFree;
        #endregion

        #region Public Properties
        /// <summary>
        /// csSetupFree for a setup with content, csNoSetup for an empty slot.
        /// </summary>
        public teNBM SetupAssignment
        {
            get { return m_eSetupAssignment; }
            set { m_eSetupAssignment = value; }
        }
        #endregion

        #region Public Methods
        /// <summary>
        /// Writes every read/write property the setup class declares as a child element.
        /// </summary>
        public virtual void SaveToXML(XmlDocument Doc, XmlElement SetupElement, CSetup550Version.teReadWritePos ReadWritePos)
        {
            foreach (PropertyInfo pi in GetType().GetProperties(BindingFlags.Public | BindingFlags.Instance | BindingFlags.DeclaredOnly))
            {
                XmlElement Element = Doc.CreateElement(pi.Name);
                Element.InnerText = pi.GetValue(this, null).ToString();
                SetupElement.AppendChild(Element);
            }
        }

        /// <summary>
        /// Reads the properties back from the child elements; elements the class does not know
        /// are skipped, an unreadable value throws.
        /// </summary>
        public virtual void LoadFromXML(XmlNode SetupNode, Version FirmwareVersion)
        {
            foreach (XmlNode Node in SetupNode.ChildNodes)
            {
                PropertyInfo pi = GetType().GetProperty(Node.Name, BindingFlags.Public | BindingFlags.Instance | BindingFlags.DeclaredOnly);
                if (pi == null || Node.NodeType != XmlNodeType.Element)
                    continue;
                string strValue = Node.InnerText.Trim();
                if (pi.PropertyType.IsEnum)
                    pi.SetValue(this, Enum.Parse(pi.PropertyType, strValue), null);
                else
                    pi.SetValue(this, Convert.ChangeType(strValue, pi.PropertyType, System.Globalization.CultureInfo.InvariantCulture), null);
            }
        }
        #endregion
    }
}
