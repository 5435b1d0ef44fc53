/*
 * An AutoCAD extension that checks the license online when it loads, then either offers an
 * available update or walks an unlicensed user through the license forms. It also adds two
 * commands for manual activation and manual update checks. Initialize runs once on load, and the
 * commands run independently of it. Update prompts share two pieces of state: the dontShowUpdate
 * setting and a per-user registry value holding the last version the user was notified about.
 */
using Autodesk.AutoCAD.Runtime;
using liblm;
using Microsoft.Win32;
using Newtonsoft.Json.Linq;
using NorbeDor;
using NorbeDor.LIC;
using NorbeDor.LICENSE;
using NorbeDor.Properties;
using System;
using System.Net.Http;
using System.Reflection;
using System.Windows.Forms;

[assembly: CommandClass(typeof(NorbeDor.SprinklerActivator.Activator))]

namespace NorbeDor.SprinklerActivator
{
    public class Activator : IExtensionApplication
    {
       
        public void Initialize() 
        {
            try
            {
                // Using .Result blocks the AutoCAD thread until the online check finishes, and any
                // exception from it reaches the catch below.
                bool licensed = LicenseChecker.CheckLicenseOnline().Result;
                if (licensed)
                {
                    (bool, string) versionCheck = SprinklerModuleActivator.CheckUpdate.CheckForVersion().Result;
                    bool newVersion = versionCheck.Item1;
                    string version = versionCheck.Item2;
                    if (newVersion)
                    {
                        string lastVersionCheck = (string)Registry.GetValue(@"HKEY_CURRENT_USER\SOFTWARE\SmKMS", "lastVersionNotify", null);
                        // The update dialog appears when dontShowUpdate is false, or when a stored
                        // version exists and differs from the new one. For example, stored "1.2"
                        // and new "1.3" shows the dialog even with dontShowUpdate true. With
                        // nothing stored and the setting true, no dialog appears.
                        if (!Settings.Default.dontShowUpdate || (lastVersionCheck != null && lastVersionCheck != version))
                        {
                            UpdateForm updateform = new UpdateForm();
                            updateform.ShowDialog();
                            // This is written after the dialog closes, so the next load compares
                            // against this version.
                            Registry.SetValue(@"HKEY_CURRENT_USER\SOFTWARE\SmKMS", "lastVersionNotify", version);
                        }
                        
                    }
                }
                else
                {
                    // When unlicensed, both forms are shown one after the other unless the stored
                    // flag suppresses them.
                    bool dontShow = NorbeDor.Setting.getDontShow();
                    if (!dontShow)
                    {
                        ResponseForm responseForm = new ResponseForm();
                        responseForm.ShowDialog();
                        InstallerForm licenseForm = new InstallerForm();
                        licenseForm.ShowDialog();
                    }
                }
                
                
            }
            catch (System.Exception ex)
            {
                MessageBox.Show(ex.Message);

            }
        }

        [CommandMethod("BRAVOTRAActivate")]  // this method can have any name
        public void showActivator()
        {
            bool licensed = LicenseChecker.CheckLicenseOnline().Result;
            if (licensed)
            {
                CustomMessageBoxForm.Show("You are already licensed", "License Status");
            }
            else
            {
                InstallerForm installerForm = new InstallerForm();
                installerForm.ShowDialog();
            }

        }
        [CommandMethod("BRAVOTRAUpdate")]  // this method can have any name
        public void showUpdater()
        {

            (bool, string) versionCheck = SprinklerModuleActivator.CheckUpdate.CheckForVersion().Result;
            bool newVersion = versionCheck.Item1;
            string version = versionCheck.Item2;
            if (newVersion)
            {
                // After a manual check, later loads show the dialog only when the recorded version
                // differs from a newer one.
                Settings.Default.dontShowUpdate = true;
                Settings.Default.Save();
                UpdateForm updateForm = new UpdateForm();
                updateForm.ShowDialog();
                Registry.SetValue(@"HKEY_CURRENT_USER\SOFTWARE\SmKMS", "lastVersionNotify", version);
            }
            else
            {
                MessageBox.Show("BRAVOTRA Sprinkler Module is up to date", "Check Update", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            

        }

        public void Terminate()
        {

        }
    }
}
