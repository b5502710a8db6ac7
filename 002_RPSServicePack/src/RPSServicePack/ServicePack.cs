/*
 * Patches an installed application in place. On load it reads the install folder, version and
 * license code from the registry, and shows whether the patch is present by checking four files in
 * the Bin folder. The install handler renames the main executable and DLL to backup names and
 * writes replacements taken from embedded resources. The uninstall handler moves those backups
 * back under their plain names. Both handlers use the path and version fields set by
 * ServicePack_Load, so they depend on the form having loaded first. Every handler ends by closing
 * the form, and when a step fails it puts the moved files back where it can before showing an
 * error.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using Microsoft.Win32;


namespace RPSServicePack
{
    public partial class ServicePack : Form
    {
        /// <summary>
        /// Install root read from the registry value RPSPath. It stays empty when no key is found,
        /// and both handlers build the Logs folder under it.
        /// </summary>
        private string RPSInstalledPath = "";
        /// <summary>
        /// Folder that holds the swapped files, formed as RPSInstalledPath plus \RAMV\Bin. Every
        /// file path in both click handlers is built from it.
        /// </summary>
        private string RPSBinPath = "";
        /// <summary>
        /// Version text from the registry. An empty value means nothing is installed, and both
        /// handlers check for that before parsing it with System.Version.
        /// </summary>
        private string RPSVersion = "";
        private string sLicense = "";
        /// <summary>
        /// True only when the registry value Code reads exactly L1. It changes only the label text,
        /// never which files are swapped.
        /// </summary>
        private bool _ISRPSLite = false;
        public ServicePack()
        {
            this.InitializeComponent();
        }

        private void ServicePack_Load(object sender, EventArgs e)
        {
            try
            {
                RegistryKey rpsregkey;

                //For 64bit operating system install path will be Wow6432Node\Ixdalin\RPS\Setup
                //For 32bit operating system install path will be Ixdalin\RPS\Setup
                rpsregkey = Registry.LocalMachine.OpenSubKey("SOFTWARE\\Ixdalin\\RPS\\Setup", false);
                // The native key is tried first, and the Wow6432Node key only when that open
                // returns null.
                if (rpsregkey == null)
                {
                    rpsregkey = Registry.LocalMachine.OpenSubKey("SOFTWARE\\Wow6432Node\\Ixdalin\\RPS\\Setup", false);
                }
                if (rpsregkey != null)
                {
                    this.RPSInstalledPath = rpsregkey.GetValue("RPSPath").ToString();
                    this.RPSBinPath = this.RPSInstalledPath + @"\RAMV\Bin";
                    this.RPSVersion = rpsregkey.GetValue("VERSION").ToString();
                    // Code is read in its own try, so a missing value only clears the lite flag
                    // instead of sending control to the outer catch that disables the buttons.
                    try
                    {
                        sLicense = rpsregkey.GetValue("Code").ToString();
                        if (sLicense == "L1")
                        {
                            _ISRPSLite = true;
                        }
                        else
                        {
                            _ISRPSLite = false;
                        }
                    }
                    catch
                    {
                        _ISRPSLite = false;
                    }
                }
                // Only the version string decides whether anything is installed. When no key was
                // found it stays empty, and the else branch disables both buttons.
                if (!string.IsNullOrEmpty(this.RPSVersion))
                {
                    if (_ISRPSLite)
                    {
                        // This label is set before the version check, so every installed version
                        // gets shown, with LITE appended when the flag is set.
                        lblRPSVER.Text = this.RPSVersion + " LITE";
                    }
                    else
                    {
                        lblRPSVER.Text = this.RPSVersion;
                    }
                    // Parsed outside the inner try, so text that is not a dotted version throws to
                    // the outer catch. Example: 6.10.001 gives Major 6, Minor 10, Build 1 and
                    // passes the check below; 6.10 has Build -1 and fails it.
                    System.Version RPSVer = new System.Version(this.RPSVersion);
                    try
                    {
                        // For any other version neither branch runs and the designer defaults
                        // stay: install button visible and enabled, uninstall button hidden.
                        // Clicking install then reports the version mismatch.
                        if (RPSVer.Major == 6 && RPSVer.Minor == 10 && RPSVer.Build == 1)
                        {
                            // All four files together mark the patch as installed: the originals
                            // under the 610 names plus the replacements under the plain names. If
                            // any one is missing, the patch counts as not installed.
                            if (File.Exists(this.RPSBinPath + @"\RAMVMain610.exe") && File.Exists(this.RPSBinPath + @"\RAMVMain.exe") && File.Exists(this.RPSBinPath + @"\NET_ViperLegacy610.dll") && File.Exists(this.RPSBinPath + @"\NET_ViperLegacy.dll"))
                            {
                                if (_ISRPSLite)
                                {
                                    // The SP1 suffix replaces the plain label only when all four
                                    // marker files are found.
                                    lblRPSVER.Text = this.RPSVersion + " LITE SP1";
                                }
                                else
                                {
                                    lblRPSVER.Text = this.RPSVersion + " SP1";
                                }

                                // The install and uninstall buttons sit at the same location, so
                                // exactly one of them is shown, together with the
                                // already-installed prompt.
                                btnservicepack.Visible = false;
                                btnrevertservicepack.Visible = true;
                                label1.Visible = true;
                            }
                            else
                            {
                                btnservicepack.Visible = true;
                                btnrevertservicepack.Visible = false;
                                label1.Visible = false;
                            }
                        }
                    }
                    catch
                    {
                    }
                }
                else
                {
                    btnservicepack.Enabled = false;
                    btnrevertservicepack.Enabled = false;
                }
            }
            catch (Exception)
            {
                btnservicepack.Enabled = false;
                btnrevertservicepack.Enabled = false;
            }
        }


        /// <summary>
        /// Install sequence: version gate, four-file marker check, offer to close running
        /// instances, clearing of leftover backups, renaming of both originals, writing of the
        /// embedded replacements, then a size check. Each exit closes the form.
        /// </summary>
        private void btnservicepack_Click(object sender, EventArgs e)
        {

            try
            {
                // An empty version means Load found no registry key. The form closes and nothing
                // else runs, because the else branch is skipped.
                if (string.IsNullOrEmpty(this.RPSVersion))
                {
                    // A new Form with TopMost set is passed as the owner, so each message box in
                    // this class opens above other windows.
                    MessageBox.Show(new Form {TopMost = true}, "RPS application is not installed on this PC.", "RPS 6.10 Service Pack 1", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                    this.Close();
                }
                else
                {
                    // A parse error on this line goes to the outer catch at the end of the method,
                    // which moves no files.
                    System.Version RPSVer = new System.Version(this.RPSVersion);
                    if (RPSVer.Major == 6 && RPSVer.Minor == 10 && RPSVer.Build == 1)
                    {
                        try
                        {
                            // The same four-file marker as in Load is checked again at click time,
                            // so the state shown when the form opened is not relied on.
                            if (File.Exists(this.RPSBinPath + @"\RAMVMain610.exe") && File.Exists(this.RPSBinPath + @"\RAMVMain.exe") && File.Exists(this.RPSBinPath + @"\NET_ViperLegacy610.dll") && File.Exists(this.RPSBinPath + @"\NET_ViperLegacy.dll"))
                            {
                                MessageBox.Show(new Form {TopMost = true}, "RPS 6.10 Service Pack 1 is already installed. Installation will cancel.","RPS 6.10 Service Pack 1", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                                this.Close();

                                return;
                            }
                        }
                        catch
                        {
                            MessageBox.Show(new Form {TopMost = true}, "A problem occurred and the install process will be cancelled. Please retry the installation and contact technical support if the problem persists.", "RPS 6.10 Service Pack 1", MessageBoxButtons.OK, MessageBoxIcon.Error);
                            this.Close();

                            return;
                        }


                        // Processes are looked up by name only. A count of zero skips the prompt
                        // and goes straight to the file swap.
                        Process[] exeprocesses = Process.GetProcessesByName("RAMVMain");
                      
                        if (exeprocesses.Length >= 1)
                        {
                            // Yes kills each instance of the main process and then every process
                            // with the second name. No closes the form without touching any file.
                            if (MessageBox.Show(new Form {TopMost = true}, "RPS is open. Do you want this installer to close RPS?\nSelect \"Yes\" to close RPS and installation.\nSelect \"No\" to cancel installation.", "RPS 6.10 Service Pack 1", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == System.Windows.Forms.DialogResult.Yes)
                            {
                                foreach (Process eproc in exeprocesses)
                                {
                                    try
                                    {
                                        // A failure on any instance stops the whole install before
                                        // any file is moved. Instances already killed earlier in
                                        // the loop stay closed.
                                        eproc.Kill();
                                        eproc.Close();
                                    }
                                    catch
                                    {
                                        MessageBox.Show(new Form {TopMost = true}, "Failed to automatically close RPS, this installation will cancel. Please Logout and Exit RPS before installing this Service Pack", "RPS 6.10 Service Pack 1", MessageBoxButtons.OK, MessageBoxIcon.Error);
                                        this.Close();
                                        return;
                                    }
                                }
                                // This second list is fetched only after the user agreed and at
                                // least one main process was found. When none were running, it is
                                // never checked.
                                Process[] procs = Process.GetProcessesByName("RPS");
                                foreach (Process proc in procs)
                                {
                                    try
                                    {
                                        proc.Kill();
                                        proc.Close();
                                    }
                                    catch (Exception)
                                    {
                                        MessageBox.Show(new Form {TopMost = true}, "Failed to automatically close RPS, this installation will cancel. Please Logout and Exit RPS before installing this Service Pack", "RPS 6.10 Service Pack 1", MessageBoxButtons.OK, MessageBoxIcon.Error);
                                        this.Close();

                                        return;
                                    }
                                }
                            }
                            else 
                            {
                                this.Close();
                                return;
                            }

                        }

                       

                        // The plain names are the files in use by the application. The 610 names
                        // hold the originals while the patch is installed.
                        string mainexe = this.RPSBinPath + @"\RAMVMain.exe";
                        string mainexebackup = this.RPSBinPath + @"\RAMVMain610.exe";
                       

                        string dll = this.RPSBinPath + @"\NET_ViperLegacy.dll";
                        string dllbackup = this.RPSBinPath + @"\NET_ViperLegacy610.dll";
                      

                        // File.Move throws when the destination exists, so backups left by an
                        // earlier partial run are removed before renaming; a backup whose plain
                        // name is missing is the only copy of the original and is moved back
                        // instead. This runs only when not all four files exist.
                        if (File.Exists(mainexebackup) && !File.Exists(mainexe))
                        {
                            File.Move(mainexebackup, mainexe);
                        }
                        // After the move above, this is still true only when both names existed.
                        // In that case the stale backup is dropped and the plain file is kept as
                        // the original.
                        if (File.Exists(mainexebackup))
                        {
                            File.Delete(mainexebackup);
                        }
                        if (File.Exists(dllbackup) && !File.Exists(dll))
                        {
                            File.Move(dllbackup, dll);
                        }
                        if (File.Exists(dllbackup))
                        {
                            File.Delete(dllbackup);
                        }
                       

                        try
                        {
                            // The executable is moved first; if this fails, the only changes made
                            // so far are to the earlier backups above.
                            File.Move(mainexe, mainexebackup);
                        }
                        catch
                        {
                            //No need to restore here
                            MessageBox.Show(new Form {TopMost = true}, "A problem occurred and the install process will be cancelled. Please retry the installation and contact technical support if the problem persists.", "RPS 6.10 Service Pack 1", MessageBoxButtons.OK, MessageBoxIcon.Error);
                            this.Close();

                            return;
                        }

                        try
                        {
                            // The DLL is renamed second, so if this fails only the executable
                            // rename has to be undone, which the catch below does.
                            File.Move(dll, dllbackup);
                        }
                        catch (Exception)
                        {
                            //Only exe is replaced, restore back
                            if (File.Exists(mainexe))
                            {
                                // The plain name is cleared first, because File.Move throws when
                                // its destination already exists.
                                File.Delete(mainexe);
                            }
                            File.Move(mainexebackup, mainexe);

                            MessageBox.Show(new Form {TopMost = true}, "A problem occurred and the install process will be cancelled. Please retry the installation and contact technical support if the problem persists.", "RPS 6.10 Service Pack 1", MessageBoxButtons.OK, MessageBoxIcon.Error);
                            this.Close();

                            return;
                        }

                        // CreateNew throws if the plain name already exists; the renames above
                        // have just moved those files away.
                        FileStream fleMain = new FileStream(this.RPSBinPath + @"\RAMVMain.exe", FileMode.CreateNew);
                        FileStream fleVipLegacy = new FileStream(this.RPSBinPath + @"\NET_ViperLegacy.dll", FileMode.CreateNew);
                        try
                        {
                            // Resource names are the default namespace plus the file name. A
                            // missing resource returns null, so the Length access throws into the
                            // catch, which restores both originals.
                            Stream streamMain = Assembly.GetExecutingAssembly().GetManifestResourceStream("RPS_6_10_ServicePack.RAMVMain.exe");
                            // Copies one byte per iteration for exactly Length bytes. For example,
                            // a 2,000,000-byte resource takes 2,000,000 ReadByte and WriteByte
                            // calls.
                            for (int count = 0; count < streamMain.Length; count++)
                            {
                                fleMain.WriteByte((Byte)streamMain.ReadByte());
                            }
                            // Closed before FileInfo reads the length, so buffered bytes are
                            // written to disk first.
                            fleMain.Close();

                            Stream streamViper = Assembly.GetExecutingAssembly().GetManifestResourceStream("RPS_6_10_ServicePack.NET_ViperLegacy.dll");
                            for (int count = 0; count < streamViper.Length; count++)
                            {
                                fleVipLegacy.WriteByte((Byte)streamViper.ReadByte());
                            }
                            fleVipLegacy.Close();

                            long lFileLengthFinalExe = new FileInfo(this.RPSBinPath + @"\RAMVMain.exe").Length;
                           
                            long lFileLengthFinalViper = new FileInfo(this.RPSBinPath + @"\NET_ViperLegacy.dll").Length;
                            
                            // Size check against the embedded resource. Any mismatch throws, so
                            // the same rollback runs as for an I/O error.
                            if (lFileLengthFinalExe != streamMain.Length || lFileLengthFinalViper != streamViper.Length)
                            {
                                throw new Exception();
                            }

                           

                        }
                        catch
                        {
                            // Both streams are closed again here so the partly written files are
                            // released before they are deleted.
                            if (fleMain != null)
                            {
                                fleMain.Close();
                            }

                            if (fleVipLegacy != null)
                            {
                                fleVipLegacy.Close();
                            }

                            // Each replacement is deleted and its backup moved back, which returns
                            // both files to their state before the install.
                            if (File.Exists(mainexe))
                            {
                                File.Delete(mainexe);
                            }
                            File.Move(mainexebackup, mainexe);

                            if (File.Exists(dll))
                            {
                                File.Delete(dll);
                            }
                            File.Move(dllbackup, dll);

                            MessageBox.Show(new Form {TopMost = true}, "A problem occurred and the install process will be cancelled. Please retry the installation and contact technical support if the problem persists.", "RPS 6.10 Service Pack 1", MessageBoxButtons.OK, MessageBoxIcon.Error);
                            this.Close();
                            return;
                        }

                        // Success is shown before the log is written. The logging steps are
                        // outside any inner try, so an exception there reaches the outer catch
                        // after the files are already replaced.
                        MessageBox.Show(new Form {TopMost = true}, "RPS 6.10 Service Pack 1 installed successfully.", "RPS 6.10 Service Pack 1", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);


                        // Appends to Logs\RPSInstallation.Log under the install path: a blank
                        // line, then "<timestamp> : RPS 6.10SP1 Installed Successfully.".
                        // AppendAllText creates the file when missing; the Logs folder is
                        // created first.
                        string rpslogPath = this.RPSInstalledPath + @"\Logs";
                        Directory.CreateDirectory(rpslogPath);
                        String logMsg = System.Environment.NewLine;
                        logMsg += System.DateTime.Now.ToString() + " : RPS 6.10SP1 Installed Successfully.";
                        logMsg += System.Environment.NewLine;
                        File.AppendAllText(rpslogPath + @"\RPSInstallation.Log", logMsg);

                        this.Close();

                    }
                    else
                    {
                        // Reached for any parsed version other than 6.10 build 1, for example
                        // 6.10.2 or 6.9.1.
                        MessageBox.Show(new Form {TopMost = true}, "This Services Pack applies only to RPS version 6.10.001.", "RPS 6.10 Service Pack 1", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        this.Close();
                    }
                }
            }
            catch
            {
                // Outer catch covering version parsing, process lookup, the leftover-backup
                // cleanup, stream creation and logging. It only reports the error and closes the
                // form; it moves no files.
                MessageBox.Show(new Form {TopMost = true}, "A problem occurred and the install process will be cancelled. Please retry the installation and contact technical support if the problem persists.", "RPS 6.10 Service Pack 1", MessageBoxButtons.OK, MessageBoxIcon.Error);
                this.Close();

                return;
            }

        }
        /// <summary>
        /// Moves the *610 originals back under the plain names, one file at a time. A temporary
        /// copy of each current file is kept so it can be put back if either swap fails.
        /// </summary>
        private void btnrevertservicepack_Click(object sender, EventArgs e)
        {
            try
            {

                // Same not-installed guard as the install handler, but here it returns explicitly.
                if (string.IsNullOrEmpty(this.RPSVersion))
                {
                    MessageBox.Show(new Form {TopMost = true}, "RPS application is not installed on this PC.", "RPS 6.10 Service Pack 1", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                    this.Close();
                    return;
                }
                System.Version RPSVer = new System.Version(this.RPSVersion);
                if (RPSVer.Major == 6 && RPSVer.Minor == 10 && RPSVer.Build == 1)
                {
                    // Processes are closed before any file check. Choosing Yes therefore closes
                    // them even when the patch turns out not to be installed.
                    Process[] exeprocesses = Process.GetProcessesByName("RAMVMain");

                    if (exeprocesses.Length >= 1)
                    {
                        if (MessageBox.Show(new Form {TopMost = true}, "RPS is open. Do you want this installer to close RPS?\nSelect \"Yes\" to close RPS and uninstallation.\nSelect \"No\" to cancel uninstallation.", "RPS 6.10 Service Pack 1", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == System.Windows.Forms.DialogResult.Yes)
                        {
                            foreach (Process eproc in exeprocesses)
                            {
                                try
                                {
                                    eproc.Kill();
                                    eproc.Close();
                                }
                                catch
                                {
                                    MessageBox.Show(new Form {TopMost = true}, "Failed to automatically close RPS, this uninstallation will cancel. Please Logout and Exit RPS before uninstalling this Service Pack.", "RPS 6.10 Service Pack 1", MessageBoxButtons.OK, MessageBoxIcon.Error);
                                    this.Close();
                                    return;
                                }
                            }


                            Process[] procs = Process.GetProcessesByName("RPS");
                            foreach (Process proc in procs)
                            {
                                try
                                {
                                    proc.Kill();
                                    proc.Close();
                                }
                                catch (Exception)
                                {
                                    MessageBox.Show(new Form {TopMost = true}, "Failed to automatically close RPS, this uninstallation will cancel. Please Logout and Exit RPS before uninstalling this Service Pack", "RPS 6.10 Service Pack 1", MessageBoxButtons.OK, MessageBoxIcon.Error);
                                    this.Close();

                                    return;
                                }
                            }
                        }
                        else
                        {
                            this.Close();
                            return;
                        }

                    }

                    try
                    {
                        // The reversal runs only when all four marker files exist. Otherwise the
                        // user is told the patch is not installed.
                        if (File.Exists(this.RPSBinPath + @"\RAMVMain610.exe") && File.Exists(this.RPSBinPath + @"\RAMVMain.exe") && File.Exists(this.RPSBinPath + @"\NET_ViperLegacy610.dll") && File.Exists(this.RPSBinPath + @"\NET_ViperLegacy.dll"))
                        {
                            string mainexe = this.RPSBinPath + @"\RAMVMain.exe";
                            string mainexebackup = this.RPSBinPath + @"\RAMVMain610.exe";
                            // Temporary copy of the current replacement, deleted once both originals
                            // are back in place.
                            string mainexeRestorefile = this.RPSBinPath + @"\RAMVMainBackup.exe";

                            string dll = this.RPSBinPath + @"\NET_ViperLegacy.dll";
                            string dllbackup = this.RPSBinPath + @"\NET_ViperLegacy610.dll";
                            string dllRestorefile = this.RPSBinPath + @"\NET_ViperLegacyBackup.dll";

                            try
                            {
                                // File.Copy is called without overwrite, so a temporary copy left
                                // by an earlier run makes this throw. The uninstall then cancels
                                // before anything changes.
                                File.Copy(mainexe, mainexeRestorefile);
                            }
                            catch (Exception)
                            {
                                MessageBox.Show(new Form {TopMost = true}, "A problem occurred and the uninstall process will be cancelled. Please retry the uninstallation and contact technical support if the problem persists.", "RPS 6.10 Service Pack 1", MessageBoxButtons.OK, MessageBoxIcon.Error);
                                this.Close();
                                return;
                            }

                            try
                            {
                                if (File.Exists(mainexe))
                                {
                                    // Deleting the current executable clears its name so the
                                    // backup can be moved onto it.
                                    File.Delete(mainexe);
                                }

                            }
                            catch (Exception)
                            {
                                //No need to restore here
                                if (File.Exists(mainexeRestorefile))
                                {
                                    // At this point the only extra file is the temporary copy, so
                                    // removing it returns the folder to its starting state.
                                    File.Delete(mainexeRestorefile);
                                }

                                MessageBox.Show(new Form {TopMost = true}, "A problem occurred and the uninstall process will be cancelled. Please retry the uninstallation and contact technical support if the problem persists.", "RPS 6.10 Service Pack 1", MessageBoxButtons.OK, MessageBoxIcon.Error);
                                this.Close();

                                return;
                            }

                            try
                            {
                                // The backup is moved onto the plain name; the temporary copy is
                                // kept until the DLL is reverted too. If the move fails, the
                                // temporary copy goes back to the plain name.
                                File.Move(mainexebackup, mainexe);

                            }
                            catch (Exception)
                            {
                                File.Move(mainexeRestorefile, mainexe);

                                MessageBox.Show(new Form {TopMost = true}, "A problem occurred and the uninstall process will be cancelled. Please retry the uninstallation and contact technical support if the problem persists.", "RPS 6.10 Service Pack 1", MessageBoxButtons.OK, MessageBoxIcon.Error);
                                this.Close();

                                return;
                            }

                            // The executable is reverted by this point. A failure in the DLL steps
                            // below puts the original back as the backup and the replacement back
                            // from its temporary copy, so both stay the replacements.
                            try
                            {
                                File.Copy(dll, dllRestorefile);
                            }
                            catch (Exception)
                            {
                                // Undoes the executable in reverse order: the original goes back
                                // to its 610 name, then the temporary copy returns to the plain
                                // name.
                                File.Move(mainexe, mainexebackup);
                                File.Move(mainexeRestorefile, mainexe);
                                MessageBox.Show(new Form {TopMost = true}, "A problem occurred and the uninstall process will be cancelled. Please retry the uninstallation and contact technical support if the problem persists.", "RPS 6.10 Service Pack 1", MessageBoxButtons.OK, MessageBoxIcon.Error);
                                this.Close();
                                return;
                            }

                            try
                            {
                                if (File.Exists(dll))
                                {
                                    File.Delete(dll);
                                }

                            }
                            catch (Exception)
                            {
                                //Only the exe needs restoring here
                                if (File.Exists(dllRestorefile))
                                {
                                    // The DLL was not deleted, so only its temporary copy needs
                                    // removing before the executable steps are undone.
                                    File.Delete(dllRestorefile);
                                }
                                File.Move(mainexe, mainexebackup);
                                File.Move(mainexeRestorefile, mainexe);

                                MessageBox.Show(new Form {TopMost = true}, "A problem occurred and the uninstall process will be cancelled. Please retry the uninstallation and contact technical support if the problem persists.", "RPS 6.10 Service Pack 1", MessageBoxButtons.OK, MessageBoxIcon.Error);
                                this.Close();

                                return;
                            }

                            try
                            {
                                // Once this move succeeds both originals are in place, and the
                                // DLL's temporary copy is no longer needed.
                                File.Move(dllbackup, dll);
                                if (File.Exists(dllRestorefile))
                                {
                                    File.Delete(dllRestorefile);
                                }
                            }
                            catch (Exception)
                            {
                                // Full rollback: the DLL replacement comes back from its copy,
                                // then the executable steps are undone as above. This leaves the
                                // four-file installed state.
                                File.Move(dllRestorefile, dll);
                                File.Move(mainexe, mainexebackup);
                                File.Move(mainexeRestorefile, mainexe);
                                MessageBox.Show(new Form {TopMost = true}, "A problem occurred and the uninstall process will be cancelled. Please retry the uninstallation and contact technical support if the problem persists.", "RPS 6.10 Service Pack 1", MessageBoxButtons.OK, MessageBoxIcon.Error);
                                this.Close();

                                return;
                            }
                            // The executable's temporary copy is kept until here so every earlier
                            // rollback path could use it.
                            if (File.Exists(mainexeRestorefile))
                            {
                                File.Delete(mainexeRestorefile);
                            }

                            MessageBox.Show(new Form {TopMost = true}, "RPS 6.10 Service Pack 1 Uninstalled successfully.", "RPS 6.10 Service Pack 1", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);

                            // Writes to the same log file, in the same format as install, but with
                            // a removal message.
                            string rpslogPath = this.RPSInstalledPath + @"\Logs";
                            Directory.CreateDirectory(rpslogPath);
                            String logMsg = System.Environment.NewLine;
                            logMsg += System.DateTime.Now.ToString() + " : RPS 6.10SP1 removed Successfully.";
                            logMsg += System.Environment.NewLine;
                            File.AppendAllText(rpslogPath + @"\RPSInstallation.Log", logMsg);

                            this.Close();

                        }
                        else
                        {
                            // This branch can also be reached after running instances were closed
                            // above.
                            MessageBox.Show(new Form {TopMost = true}, "RPS 6.10 Service Pack 1 is not installed", "RPS 6.10 Service Pack 1", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                            this.Close();
                            return;
                        }

                    }
                    catch
                    {
                        // Catches failures in the four-file check, in any rollback step and in
                        // logging. It moves no further files.
                        MessageBox.Show(new Form {TopMost = true}, "A problem occurred and the uninstall process will be cancelled. Please retry the uninstallation and contact technical support if the problem persists.", "RPS 6.10 Service Pack 1", MessageBoxButtons.OK, MessageBoxIcon.Error);
                        this.Close();

                        return;
                    }

                }
                else
                {
                    // Same version gate as the install handler: only 6.10 build 1 passes.
                    MessageBox.Show(new Form {TopMost = true}, "This Services Pack applies only to RPS version 6.10.001", "RPS 6.10 Service Pack 1", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                    this.Close();

                }
            }
            catch (Exception)
            {
                // Covers version parsing and process lookup failures, which happen before any file
                // is touched.
                MessageBox.Show(new Form {TopMost = true}, "A problem occurred and the uninstall process will be cancelled. Please retry the uninstallation and contact technical support if the problem persists.", "RPS 6.10 Service Pack 1", MessageBoxButtons.OK, MessageBoxIcon.Error);
                this.Close();
            }

        }

        private void btncancel_Click(object sender, EventArgs e)
        {
            // Closes without touching any file. Every other handler also ends by closing the form,
            // so one run of the dialog performs at most one action.
            this.Close();
        }

    }
}
