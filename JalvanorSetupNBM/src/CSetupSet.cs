using System;
using System.Collections;
using System.Diagnostics;
using System.Xml;
using Jalvanor.Constants.NBM;


namespace Jalvanor.Setup.NBM
{
   /// <summary>
   /// Helper static class for Save and Load setups.
   /// </summary>
   public static class CSetupSet
   {
      //............................................................................
      /// <summary>
      /// Inserts the product number in a given output path
      /// </summary>
      /// <param name="Path">Output path.</param>
      /// <param name="PN">Product number that prefixes the file name.</param>
      public static string InsertProductNameInPath( string Path, string PN )
      {
         try
         {
            string strDir = System.IO.Path.GetDirectoryName( Path );
            string strName = System.IO.Path.GetFileName( Path );
            if( !strName.StartsWith( PN ) )
            {
               strName = PN + strName;
            }
            // For example, "C:\out\a.xml" with PN "X1" gives "C:\out\X1a.xml". A name that already
            // starts with PN is kept unchanged.
            return System.IO.Path.Combine( strDir, strName );
         }
         catch
         {
            // When the path cannot be split, for example because it is null or contains invalid
            // characters, the input path is returned as is.
            return Path;
         }
      }

      //............................................................................
      /// <summary>
      /// Save a collection of setups into an XML file.
      /// </summary>
      /// <param name="Path">Path to the created XML file.</param>
      /// <param name="Setups">The collection of setups that should be saved.</param>
      /// <param name="fDevice510">True if a NBM520 type collection belongs to a NIM510.</param>
      /// <param name="FirmwareVersion">Firmware version of the corresponding instrument</param>
      public static void SaveSetups( string Path, CSetup[] Setups, bool fDevice510, Version FirmwareVersion )
      {
         if( Setups == null )
         {
            Trace.WriteLine( "0072" );
            Trace.Flush( );
            return;
         }
         else if( ( ( Setups.GetType() != typeof( CSetup550[] ) )
             && ( Setups.GetType() != typeof( CSetup520[] ) )
             && ( Setups.GetType() != typeof( CSetupRM2[] ) ) ) )
         {
            Trace.WriteLine( "0073" );
            Trace.Flush( );
            return;
         }
         try
         {
            XmlDocument Doc = new XmlDocument();
            Doc.LoadXml( "<?xml version='1.0' encoding='UTF-8'?> <NBM_Setups/>" );
            XmlAttribute Attr = Doc.CreateAttribute( "DeviceType" );
            // This is the default layout for 520, 510 and RADMAN2 files. Only NBM-550 picks a
            // layout from the firmware version.
            CSetup550Version.teReadWritePos eReadWritePos = CSetup550Version.teReadWritePos.eREAD_WRITE_DATA;
            if( Setups.GetType() == typeof( CSetup550[] ) )
            {
               Attr.Value = "NBM-550";

               CSetup550Version SetupVersion = new CSetup550Version();
               SetupVersion.GetReadVersionForSetup( FirmwareVersion, out eReadWritePos );
            }
            else if( Setups.GetType() == typeof( CSetupRM2[] ) )
            {
               // Reloading replaces the NBM_Setups root with RM2_Setups. The attribute is created
               // again because the earlier one belongs to the discarded document.
               Doc.LoadXml( "<?xml version='1.0' encoding='UTF-8'?> <RM2_Setups/>" );
               Attr = Doc.CreateAttribute( "DeviceType" );
               Attr.Value = "RADMAN2";
            }
            else
            {
               if( fDevice510 == false )
               {
                  Attr.Value = "NBM-520";
               }
               else
               {
                  Attr.Value = "NIM-510";
               }
               eReadWritePos = CSetup550Version.teReadWritePos.eREAD_WRITE_DATA;
            }
            Doc.DocumentElement.Attributes.Append( Attr );

            Attr = Doc.CreateAttribute( "FirmwareVersion" );
            // An unknown version is written as 0.1.0, the version LoadSetups gives an unknown file.
            Attr.Value = ( FirmwareVersion ?? new Version( 0, 1, 0 ) ).ToString( 3 );
            Doc.DocumentElement.Attributes.Append( Attr );

            XmlElement SetupElement;
            foreach( CSetup Setup in Setups )
            {
               SetupElement = Doc.CreateElement( "Setup" );

               Attr = Doc.CreateAttribute( "SUAssign" );
               Attr.Value = Setup.SetupAssignment.ToString();
               SetupElement.Attributes.Append( Attr );
               // Only free setups carry content. Other setups store just their SUAssign attribute.
               if( Setup.SetupAssignment == teNBM.csSetupFree )
                  Setup.SaveToXML( Doc, SetupElement, eReadWritePos );

               Doc.DocumentElement.AppendChild( SetupElement );
            }
            Doc.Save( Path );
         }
         catch( Exception E )
         {
            // Failures are traced and handed on, so the caller knows the file was not written.
            Trace.WriteLine( "0074\t" + E.GetType().ToString() );
            Trace.Flush( );
            throw;
         }
      }

      //............................................................................
      /// <summary>
      /// Loads a setup collection from a file.
      /// </summary>
      /// <param name="Path">Path to the input file.</param>
      /// <param name="FirmwareVersion">Firmware version of the NBM550 or RADMAN2.</param>
      /// <param name="strDeviceType">Type of the device. This can be a NBM550 or a RADMAN2</param>
      /// <returns>Returns an array of some type CSetup.
      /// NULL will returned if any errors were occurred.</returns>
      public static CSetup[] LoadSetups( string Path, out Version FirmwareVersion, out string strDeviceType )
      {
         XmlDocument xmlDoc = new XmlDocument();
         // With no resolver, external DTDs and entities named in the file are not fetched.
         xmlDoc.XmlResolver = null;
         XmlNode           Node;
         String            strValue;
         Version           FirmwareVersionX;
         ArrayList         Setups = new ArrayList( );

         // The out values are set before the try, so every null return still hands back "" and
         // version 0.1.
         strDeviceType = "";
         FirmwareVersion = new Version( 0, 1 );

         try
         {
            xmlDoc.Load( Path );

            Node = xmlDoc.DocumentElement.Attributes.GetNamedItem( "DeviceType" );
            if( Node == null )
            {
               Trace.WriteLine( "0075" );
               Trace.Flush( );
               return null;
            }

            strDeviceType = Node.Value.Trim();
            if( ( strDeviceType != "NBM-550" )
               && ( strDeviceType != "NBM-520" )
               && ( strDeviceType != "RADMAN2" )
               && ( strDeviceType != "NIM-510" ) )
            {
               Trace.WriteLine( "0076" );
               Trace.Flush( );
               return null;
            }

            Node = xmlDoc.DocumentElement.Attributes.GetNamedItem( "FirmwareVersion" );
            if( Node == null )
            {
               Trace.WriteLine( "0077" );
               Trace.Flush( );
               return null;
            }

            strValue = Node.Value.Trim();
            strValue += ".0";

            FirmwareVersionX = new Version( strValue );

            XmlNodeList nodes = xmlDoc.DocumentElement.SelectNodes( "./Setup" );

            // FirmwareVersion is only overwritten once the file's version has parsed successfully.
            FirmwareVersion = FirmwareVersionX;
            foreach( XmlNode N in nodes )
            {
               Node = N.Attributes.GetNamedItem( "SUAssign" );
               // Setup elements without an SUAssign attribute are skipped, so the result can hold
               // fewer entries than the file.
               if( Node != null )
               {
                  strValue = Node.Value.Trim();
                  // An unknown assignment name makes Enum.Parse throw, and then the whole load
                  // returns null.
                  teNBM SetupAssignment = (teNBM)Enum.Parse( typeof( teNBM ), strValue );

                  CSetup Setup;
                  if( strDeviceType == "NBM-550" )
                  {
                     Setup = new CSetup550();
                  }
                  else if( strDeviceType == "RADMAN2" )
                  {
                     Setup = new CSetupRM2();
                  }
                  else
                  {
                     // NBM-520 and NIM-510 files both load as CSetup520. The 510 distinction is
                     // not returned in the setups, only in strDeviceType.
                     Setup = new CSetup520();
                  }

                  if( SetupAssignment == teNBM.csSetupFree )
                  {
                     Setup.SetupAssignment = teNBM.csSetupFree;
                     Setup.LoadFromXML( N, FirmwareVersionX );
                  }
                  else
                  {
                     // Any assignment other than free is normalised to csNoSetup, and its XML
                     // content is not read.
                     Setup.SetupAssignment = teNBM.csNoSetup;
                  }

                  Setups.Add( Setup );
               }
            }

            if( strDeviceType == "NBM-550" )
            {
               // The typed ToArray gives an exact CSetup550[], which is the array type SaveSetups
               // accepts.
               return (CSetup550[])Setups.ToArray( typeof( CSetup550 ) );
            }
            else if( strDeviceType == "RADMAN2" )
            {
               return (CSetupRM2[])Setups.ToArray( typeof( CSetupRM2 ) );
            }
            else
            {
               return (CSetup520[])Setups.ToArray( typeof( CSetup520 ) );
            }
         }
         catch( Exception E )
         {
            Trace.WriteLine( "0078\t" + E.GetType().ToString() );
            Trace.Flush( );
            return null;
         }
      }
   }
}
