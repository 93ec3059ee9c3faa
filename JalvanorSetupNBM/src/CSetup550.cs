using System;
using System.Collections.Generic;
using System.Xml;

namespace Jalvanor.Setup.NBM
{
    /// <summary>
    /// Setup of an NBM-550: an ordered list of SCPI commands with their values, as PARSET?
    /// returns it and PARSET_SAVE sends it.
    /// </summary>
    public class CSetup550 : CSetup
    {
        #region Private Variables
        private List<string> m_lstCommands = new List<string>();
        private List<string> m_lstValues = new List<string>();
        #endregion

        #region Public Methods
        /// <summary>
        /// Count of entries written in the given layout.
        /// </summary>
        public int GetSetupLength(CSetup550Version.teReadWritePos ReadWritePos)
        {
            return m_lstCommands.Count;
        }

        public void GetValue(int Index, out string SCPICommand, out string Value)
        {
            SCPICommand = m_lstCommands[Index];
            Value = m_lstValues[Index];
        }

        /// <summary>
        /// Sets the value of a command; a new command is appended.
        /// </summary>
        public void SetValue(string SCPICommand, string Value)
        {
            int nIndex = m_lstCommands.IndexOf(SCPICommand);
            if (nIndex < 0)
            {
                m_lstCommands.Add(SCPICommand);
                m_lstValues.Add(Value);
            }
            else
                m_lstValues[nIndex] = Value;
        }

        public override void SaveToXML(XmlDocument Doc, XmlElement SetupElement, CSetup550Version.teReadWritePos ReadWritePos)
        {
            for (int i = 0; i < GetSetupLength(ReadWritePos); i++)
            {
                XmlElement Element = Doc.CreateElement("Param");
                Element.SetAttribute("Cmd", m_lstCommands[i]);
                Element.SetAttribute("Value", m_lstValues[i]);
                SetupElement.AppendChild(Element);
            }
        }

        public override void LoadFromXML(XmlNode SetupNode, Version FirmwareVersion)
        {
            foreach (XmlNode Node in SetupNode.SelectNodes("./Param"))
                SetValue(Node.Attributes["Cmd"].Value, Node.Attributes["Value"].Value);
        }
        #endregion
    }

    /// <summary>
    /// Picks the setup layout of an NBM-550 firmware.
    /// </summary>
    public class CSetup550Version
    {
        /// <summary>
        /// Layouts of the setup data; the firmware versions known here all use eREAD_WRITE_DATA.
        /// </summary>
        public enum teReadWritePos
        {
            eREAD_WRITE_DATA
        }

        public void GetReadVersionForSetup(Version FirmwareVersion, out teReadWritePos ReadWritePos)
        {
            ReadWritePos = teReadWritePos.eREAD_WRITE_DATA;
        }
    }
}
