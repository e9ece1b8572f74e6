/*
 * Exercises the shared library's helpers the way callers use them: the registry-gated error
 * logger, the AES and DES string and file helpers and the aes console tool, the info.dat product
 * reader, the input controls' dirty and read-only state, the TDM port panels, and rules such as
 * version ordering, IP checks, rounding and culture-independent numbers. Tests that touch
 * process-wide state put it back when they finish. The logger test deletes its registry tree, the
 * culture test restores the thread culture, and RunConsole restores Console.Out. The helpers at
 * the end are shared: CheckIp wraps the IP validator, Ports collects port controls recursively,
 * NewTempDir gives each test its own folder, and RunConsole captures console output.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Security.Cryptography;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using Microsoft.Win32;
using WmuxCommonCS;
using Xunit;

namespace UnitTests
{
    /// <summary>018 WmuxCommonCS (with 005) and the 001 aes tool: the jobs that callers reach.</summary>
    public class CommonCSTests
    {
        /// <summary>
        /// The test build output folder; the shipped Files\info.dat is read from here, both by the
        /// aes tool test and as the source copied next to Application.StartupPath.
        /// </summary>
        private static string OutputDir { get { return AppDomain.CurrentDomain.BaseDirectory; } }

        // ---- jobs ----

        [Fact]
        public void ErrorLoggerWritesTheLevelsTheRegistryEnables()
        {
            // A new company name for each run keeps this key apart from any real settings and from
            // other runs; the finally block removes the whole tree.
            string company = "UnitTestCo" + Guid.NewGuid().ToString("N");
            // The using closes the key before CreateErrorLogger reads the level from it.
            using (RegistryKey advanced = Registry.CurrentUser.CreateSubKey(@"SOFTWARE\" + company + @"\TestManager\Advanced"))
                advanced.SetValue("ErrorLogger", "1000"); // exception level only
            // try/finally makes the registry cleanup run even when an assertion fails.
            try
            {
                // Unique markers let the search below pick this run's log out of every log file
                // the process has written.
                string written = "written-" + Guid.NewGuid().ToString("N"), dropped = "dropped-" + Guid.NewGuid().ToString("N");
                // The logger must be created before the add calls, because that is where it reads
                // the enabled levels from the registry key written above.
                ErrorLogger.CreateErrorLogger(company, "Test Manager");
                // The lower-case overload takes the stack text first and the message second; the
                // asserts expect them under "[Exception]:" and "[Message]:" respectively.
                ErrorLogger.addToLog("at Somewhere()", written);       // exception level
                ErrorLogger.AddToLog("error {0}", dropped);            // error level: not enabled
                // Entries are buffered, so the file is flushed here; without it the read below can
                // miss the written marker.
                ErrorLogger.EmptyTheBuffer();

                string logs = Path.Combine(GlobalConsts.NmsTempFolderPath, "logs");
                // Log names carry the process id; Single throws unless exactly one of those files
                // contains the marker.
                string text = Directory.GetFiles(logs, "log*_" + Process.GetCurrentProcess().Id + "*.txt")
                    .Select(File.ReadAllText).Single(t => t.Contains(written));
                Assert.Contains("[Message]: " + written, text);
                Assert.Contains("[Exception]: at Somewhere()", text);
                // The dropped marker is absent only if the logger really filtered the error level
                // rather than writing everything.
                Assert.DoesNotContain(dropped, text);
            }
            finally
            {
                // Removes the company key tree written at the start.
                Registry.CurrentUser.DeleteSubKeyTree(@"SOFTWARE\" + company);
            }
        }

        [Fact]
        public void CryptoHelpersRoundTripAndCaesIsAes128()
        {
            // One block: AES-128 (ECB) of the zero-padded text under the class's key, in hex.
            byte[] block = new byte[16];
            // "public" fills 6 of the 16 bytes and the rest stay zero, which is the zero-padded
            // single block the expected value is built from.
            Encoding.ASCII.GetBytes("public").CopyTo(block, 0);
            // A reference result made with the framework's AES; with ECB and no padding, one
            // 16-byte block gives exactly one 16-byte block out.
            using (Aes aes = Aes.Create())
            {
                aes.Mode = CipherMode.ECB;
                aes.Padding = PaddingMode.None;
                // Sixteen ASCII bytes give a 128-bit key; the equality below holds only if
                // CAESCrypto uses the same key and mode.
                aes.Key = Encoding.ASCII.GetBytes("PLACEHOLDER_KEY_");
                byte[] expected = aes.CreateEncryptor().TransformFinalBlock(block, 0, 16);
                // BitConverter gives "AB-CD-..."; dropping the dashes and lowering the case gives
                // the 32-character hex string that EncryptString returns.
                Assert.Equal(BitConverter.ToString(expected).Replace("-", "").ToLowerInvariant(), CAESCrypto.EncryptString("public"));
            }
            // At 33 characters this text spans three 16-byte blocks, so the round trip covers the
            // multi-block path and the padding of the last block.
            string longText = "a community longer than one block";
            Assert.Equal(longText, CAESCrypto.DecryptString(CAESCrypto.EncryptString(longText)));
            Assert.Equal("installer", CAESCrypto.DoubleDecryption(CAESCrypto.DoubleEncryption("installer")));
            // The NEW variant takes a password on both sides; the same password must give back the
            // same text.
            Assert.Equal("secret", CAESCryptoNEW.DecryptString(CAESCryptoNEW.EncryptString("secret", "pw"), "pw"));

            // Each test gets its own folder, so the fixed names plain.txt, enc.dat and out.txt
            // never clash between tests.
            string dir = NewTempDir();
            File.WriteAllText(Path.Combine(dir, "plain.txt"), "[section]\r\nKey=Value");
            // Both DES calls report success as a bool; the text comparison below is exact,
            // including the CRLF line break.
            Assert.True(DesCrypto.EncryptFile(Path.Combine(dir, "plain.txt"), Path.Combine(dir, "enc.dat"), "pw"));
            Assert.True(DesCrypto.DecryptFile(Path.Combine(dir, "enc.dat"), Path.Combine(dir, "out.txt"), "pw"));
            Assert.Equal("[section]\r\nKey=Value", File.ReadAllText(Path.Combine(dir, "out.txt")));
        }

        [Fact]
        public void AesFileDecryptedWithAWrongPasswordLeavesNoOutput()
        {
            string dir = NewTempDir();
            File.WriteAllText(Path.Combine(dir, "plain.txt"), "Read-WriteComm:private");
            // The file is encrypted under "pw" and then decrypted under a different password.
            CAESCryptoNEW.EncryptFile(Path.Combine(dir, "plain.txt"), Path.Combine(dir, "enc.dat"), "pw");
            // The return value is not checked. The call only has to finish without throwing, which
            // the test relies on to reach the assertion.
            CAESCryptoNEW.DecryptFile(Path.Combine(dir, "enc.dat"), Path.Combine(dir, "out.txt"), "not the pw");
            // A wrong password must not leave a partial or garbled output file behind.
            Assert.False(File.Exists(Path.Combine(dir, "out.txt")));
        }

        [Fact]
        public void ProductInfoReadsBrandAndProductKeysFromInfoDat()
        {
            // Info reads Application.StartupPath\Files\info.dat; under the test host that folder
            // may be the host's own, so the shipped file is put where the code looks.
            string startupFiles = Path.Combine(Application.StartupPath, "Files");
            // CreateDirectory does nothing if the folder already exists.
            Directory.CreateDirectory(startupFiles);
            string target = Path.Combine(startupFiles, "info.dat");
            // File.Copy without overwrite throws on an existing target, so the copy happens only
            // when no info.dat is there yet.
            if (!File.Exists(target))
                File.Copy(Path.Combine(OutputDir, "Files", "info.dat"), target);

            // Both out values start at failure values, so the asserts prove that the constructor
            // reset them through the ref parameters.
            bool failed = true;
            GlobalConsts.eErrorsNumbers err = GlobalConsts.eErrorsNumbers.eInfoNewFailure;
            // The brand passed to Info is the first word of the company info name.
            string brand = GlobalConsts.WmuxCompanyInfoName.Split(' ')[0];
            Info info = new Info(brand, ref failed, ref err);

            Assert.False(failed, err.ToString());
            // A key from the general section is available straight after construction.
            Assert.Equal("1.3.6.1.4.1.4458", info.GetKey("GeneralMIBPrefix"));
            // The product names section maps the product code to its display name.
            Assert.Equal("Radio unit 5.8 GHz", info.GetKey("F58"));
            // An unknown key gives null rather than throwing.
            Assert.Null(info.GetKey("NoSuchKey"));

            // Refresh adds the chosen product's section to the general keys, which stay readable
            // as the next asserts show.
            info.Refresh(brand, "F58", "F58", ref failed, ref err);
            Assert.False(failed, err.ToString());
            Assert.Equal("25", info.GetKey("MaxTX"));              // from the [F58] product section
            Assert.Equal("1.3.6.1.4.1.4458", info.GetKey("GeneralMIBPrefix"));
            // Refresh must not leave its working copy, info plus the process id plus .ini, in the
            // temp Files folder.
            Assert.Empty(Directory.GetFiles(Path.Combine(GlobalConsts.NmsTempFolderPath, "Files"), "info" + Process.GetCurrentProcess().Id + ".ini"));
        }

        [Fact]
        public void InputControlsTrackDirtyAgainstTheirInitialValue()
        {
            using (CTextBox text = new CTextBox())
            using (CComboBox combo = new CComboBox())
            using (CCheckBox check = new CCheckBox())
            using (CNumericUpDown number = new CNumericUpDown())
            {
                // The first value set from code becomes the baseline.
                text.Text = "10.0.0.1";               // loading from code leaves the box clean
                Assert.False(text.IsDirty);
                text.Text = "10.0.0.2";
                Assert.True(text.IsDirty);
                // Returning to the baseline makes the box clean again, so IsDirty compares with
                // the initial value rather than latching on any change.
                text.Text = "10.0.0.1";
                Assert.False(text.IsDirty);

                combo.Text = "5.800";
                // The first Text assignment above set the baseline to "5.800", so this change
                // makes the box dirty.
                combo.Text = "5.820";
                Assert.True(combo.IsDirty);
                // Resetting the baseline to the current value clears the dirty state without
                // changing the text.
                combo.updateInitialValue("5.820");    // applied: the new value is the baseline
                Assert.False(combo.IsDirty);

                // The baseline is set before Checked here; a later value equal to it stays clean.
                check.UpdateInitialValue(true);
                check.Checked = true;
                Assert.False(check.IsDirty);
                check.Checked = false;
                Assert.True(check.IsDirty);

                number.Value = 7;
                // The baseline can also be set after the value; 7 against 7 is clean, and 8 is
                // dirty.
                number.UpdateInitialValue(7);
                Assert.False(number.IsDirty);
                number.Value = 8;
                Assert.True(number.IsDirty);

                // Read-only is carried out by disabling the control.
                check.IsReadOnly = true;
                Assert.False(check.Enabled);
            }
        }

        [Fact]
        public void ControlsAreEditableAgainWhenReadOnlyIsCleared()
        {
            // Every control here must implement IBLControl, or the casts below throw.
            Control[] controls = { new CNumericUpDown(), new CTextBox(), new CComboBox(), new CRadioButton(), new CCheckBox(), new CButton() };
            foreach (Control control in controls)
            {
                bool enabledChanged = false;
                ((IBLControl)control).IsReadOnly = true;
                control.EnabledChanged += (sender, e) => enabledChanged = true;
                ((IBLControl)control).IsReadOnly = false;
                Assert.True(control.Enabled, control.GetType().Name);
                // Enabled alone could already be true; the event proves that clearing read-only
                // really changed the state.
                Assert.True(enabledChanged, control.GetType().Name);
                // The controls are not in a using block, so each one is disposed here after its
                // checks.
                control.Dispose();
            }
        }

        [Fact]
        public void ComboBoxShowsTheItemThatCodeLoadsIntoText()
        {
            using (CComboBox combo = new CComboBox())
            {
                combo.Items.AddRange(new object[] { "Enabled", "Disabled" });
                // Setting Text to an item's text selects that item; "Disabled" is the second item,
                // so the index is 1.
                combo.Text = "Disabled";
                Assert.Equal(1, combo.SelectedIndex);
            }
        }

        [Fact]
        public void TdmServicesPanelMapsPortsToTheServicesBitmap()
        {
            // A panel of 32 ports, one bit of the services bitmap for each port.
            using (ctlTDMPortsServices panel = new ctlTDMPortsServices(32))
            {
                // 0xA5 sets bits 0, 2, 5 and 7, which are ports 1, 3, 6 and 8, and bit 31 is port
                // 32. The cast keeps that top bit as a negative int.
                int loaded = unchecked((int)0x800000A5);         // ports 1, 3, 6, 8 and 32
                // After this load the panel reports clean, so loading from the unit does not count
                // as an edit.
                panel.SelectActiveServices(loaded, true);
                Assert.Equal(loaded, panel.GetSelectedServices());
                // Five ports are checked, one for each set bit in the loaded value.
                Assert.Equal(5, panel.CheckedPortsNumber);
                Assert.False(panel.IsDirty);

                panel.SelectMaxActivated(0x2);                   // the user adds port 2
                Assert.True(panel.IsDirty);
                // The new bit 0x2 is OR-ed into the loaded value; no existing bit is lost.
                Assert.Equal(loaded | 0x2, panel.GetSelectedServices());

                // Only ports whose Tag is at most 8 stay enabled; the assertion below checks all
                // 32.
                panel.DisableUnLicensePorts(8);
                // Ports are searched recursively because the port controls can sit inside
                // container controls.
                List<cmpTDMPort> ports = Ports(panel);
                Assert.Equal(32, ports.Count);
                Assert.All(ports, p => Assert.Equal((int)p.Tag <= 8, p.Enabled));
            }
        }

        [Fact]
        public void TdmLoopbackPanelSetsAndValidatesLoopbacks()
        {
            using (ctlTDMPortsLoopback panel = new ctlTDMPortsLoopback(4, true))
            {
                // Current loopbacks by zero-based trunk index: trunk index 0 is normal and trunk
                // index 1 is reverse.
                var current = new SortedList<GlobalConsts.eTrunkIndices, GlobalConsts.eLoopback>
                {
                    { (GlobalConsts.eTrunkIndices)0, GlobalConsts.eLoopback.eLoopbackNormal },
                    { (GlobalConsts.eTrunkIndices)1, GlobalConsts.eLoopback.eLoopbackReverse }
                };
                // Bits 0x1 and 0x2 mark the first two trunks as in service; after this load the
                // panel is clean.
                panel.InitLoopbackValues(0x3, current, true);    // trunks 1 and 2 in service
                Assert.False(panel.IsDirty);
                // Ordered by Tag, only the first two of the four trunk controls are enabled,
                // matching the 0x3 bitmap.
                Assert.Equal(new[] { true, true, false, false }, Ports(panel).OrderBy(p => (int)p.Tag).Select(p => p.Enabled));

                panel.SelectMaxActivated(0x1);                   // the user picks trunk 1
                panel.SetSelectedLoopbackValue(GlobalConsts.eLoopback.eLoopbackLine, true);
                Assert.True(panel.IsDirty);
                SortedList<GlobalConsts.eTrunkIndices, GlobalConsts.eLoopback> desired;
                // In the desired table, trunk index 0 now holds the chosen line loopback.
                panel.GetLoopbackDesiredTable(out desired);
                Assert.Equal(GlobalConsts.eLoopback.eLoopbackLine, desired.Single(d => (int)d.Key == 0).Value);

                var remote = new SortedList<GlobalConsts.eTrunkIndices, GlobalConsts.eLoopback> { { (GlobalConsts.eTrunkIndices)0, GlobalConsts.eLoopback.eLoopbackNormal } };
                // A desired line loopback on trunk index 0 with a normal remote gives the local
                // line mode.
                Assert.Equal(GlobalConsts.eLoopbackModes.eLoopbackModeLocalLine, panel.GetLoopbackSelectedServiceValue(desired, remote));

                // Reverse over a trunk already in reverse loopback is refused; line over line is not.
                var request = new SortedList<GlobalConsts.eTrunkIndices, GlobalConsts.eLoopback>
                {
                    { (GlobalConsts.eTrunkIndices)0, GlobalConsts.eLoopback.eLoopbackLine },
                    { (GlobalConsts.eTrunkIndices)1, GlobalConsts.eLoopback.eLoopbackReverse }
                };
                // Only trunk index 1 is refused, where reverse is asked over a trunk whose current
                // state is already reverse.
                Assert.Equal(new[] { 1 }, panel.ValidateLoopback(request).Select(i => (int)i));
            }
        }

        [Fact]
        public void TdmLoopbackPanelAppliesALoopbackChosenOnATrunkWithoutOne()
        {
            using (ctlTDMPortsLoopback panel = new ctlTDMPortsLoopback(2, true))
            {
                // Trunk index 0 starts with no loopback at all rather than a normal one.
                var current = new SortedList<GlobalConsts.eTrunkIndices, GlobalConsts.eLoopback> { { (GlobalConsts.eTrunkIndices)0, GlobalConsts.eLoopback.eLoopbackNone } };
                panel.InitLoopbackValues(0x1, current, true);
                panel.SelectMaxActivated(0x1);
                panel.SetSelectedLoopbackValue(GlobalConsts.eLoopback.eLoopbackLine, true);
                // Choosing a loopback on a trunk that had none must still count as a change.
                Assert.True(panel.IsDirty);
            }
        }

        [Fact]
        public void AesToolDecryptsInfoDatOnlyWithTheKey()
        {
            // Main is private and static in the aes assembly, so it is found by reflection and
            // called in-process.
            MethodInfo main = Assembly.Load("aes").GetType("aes.Program").GetMethod("Main", BindingFlags.Static | BindingFlags.NonPublic);
            string dir = NewTempDir();
            string infoDat = Path.Combine(OutputDir, "Files", "info.dat");
            // The tool takes the key as the hex string that CAESCrypto.EncryptString produces.
            string key = CAESCrypto.EncryptString("YOUR_PASSWORD_HERE");

            string wrongIni = Path.Combine(dir, "wrong.ini");
            // The upper-case form has the same hex digits but is refused with the usage text, so
            // the key comparison is case-sensitive and a refusal writes no file.
            Assert.Contains("Usage:", RunConsole(() => main.Invoke(null, new object[] { new[] { infoDat, wrongIni, "d", key.ToUpperInvariant() } })));
            Assert.False(File.Exists(wrongIni));

            string ini = Path.Combine(dir, "info.ini");
            // With the exact key the tool decrypts info.dat to plain ini lines and prints
            // "Done...".
            Assert.Contains("Done...", RunConsole(() => main.Invoke(null, new object[] { new[] { infoDat, ini, "d", key } })));
            string[] lines = File.ReadAllLines(ini);
            Assert.Contains("[generalparamter-RENRELOR]", lines);
            Assert.Contains("GeneralMIBPrefix=1.3.6.1.4.1.4458", lines);
        }

        // ---- rules ----

        [Fact]
        public void VersionNumbersCompareByTheFirstDifferingPart()
        {
            // The text after "_b" is read as the build number; the trailing part is not checked
            // here.
            VersionNumber v4934 = VersionNumber.TryParse("4.9.34_b1200_01012020");
            Assert.Equal(new[] { 4, 9, 34, 1200 }, new[] { v4934.FirstNumber, v4934.SecondNumber, v4934.ThirdNumber, v4934.BuildNumber });
            // Without the build part the text is not a version, and TryParse gives null rather
            // than throwing.
            Assert.Null(VersionNumber.TryParse("4.9.34"));

            VersionNumber v5010 = new VersionNumber(5, 0, 10, 0);
            Assert.True(v5010 > v4934);
            // The comparison is by the first differing part: 4 against 5 decides even though 34 is
            // greater than 10.
            Assert.False(v4934 > v5010);     // a higher later part must not outweigh a lower first part
            Assert.True(v4934 < v5010);
            Assert.False(v5010 < v4934);
            Assert.True(v5010 >= v4934);
            Assert.False(v4934 >= v5010);
            Assert.True(v4934 <= v5010);
            Assert.False(v5010 <= v4934);
            // With the first three parts equal, 1201 against 1200 decides.
            Assert.True(new VersionNumber(4, 9, 34, 1201) > v4934);   // equal numbers: the build decides
            Assert.True(v4934 >= new VersionNumber(4, 9, 34, 1200));
        }

        [Fact]
        public void IpParamsAreCheckedAgainstTheSubnetRules()
        {
            // CheckIp returns the index of the control the validator marks, and -1 when the
            // parameters are valid.
            Assert.Equal(-1, CheckIp("10.0.0.5", "255.255.255.0", "10.0.0.1"));     // valid
            Assert.Equal(0, CheckIp("224.0.0.5", "255.255.255.0", "224.0.0.1"));    // no unicast class
            Assert.Equal(1, CheckIp("10.0.0.0", "255.255.255.0", "10.0.0.1"));      // network address
            Assert.Equal(1, CheckIp("10.0.0.255", "255.255.255.0", "10.0.0.1"));    // broadcast address
            Assert.Equal(1, CheckIp("10.0.0.5", "255.0.255.0", "10.0.0.1"));        // mask not contiguous
            Assert.Equal(2, CheckIp("10.0.0.5", "255.255.255.0", "10.0.1.1"));      // gateway elsewhere
            Assert.Equal(-1, CheckIp("10.0.0.5", "255.255.255.0", "0.0.0.0"));      // no gateway
            // An empty octet in the mask is rejected rather than read as zero.
            Assert.Equal(1, CheckIp("10.0.0.5", "255.255..0", "10.0.0.1"));         // empty octet
        }

        [Fact]
        public void ProductSectionLastInTheFileIsRead()
        {
            // Only the lines under the [F58] header are kept; the [F24] value of 20 is not
            // included even though it comes first.
            Product product = new Product(new[] { "[generalparamter-renrelor]", "[F24]", "MaxTX=20", "[F58]", "MaxTX=25" }, "F58");
            Assert.Equal(new[] { "MaxTX=25" }, product.Ini);
        }

        [Fact]
        public void NumericalValueIsTheSameUnderACommaLocale()
        {
            CultureInfo culture = Thread.CurrentThread.CurrentCulture;
            // de-DE uses a comma as the decimal separator, which would break any parse that
            // depends on the culture.
            Thread.CurrentThread.CurrentCulture = new CultureInfo("de-DE");
            try
            {
                using (NumericalTextBox box = new NumericalTextBox())
                {
                    box.Value = 2.5;
                    // Setting and reading the value must agree under the comma culture.
                    Assert.Equal(2.5, box.Value);
                }
            }
            finally
            {
                // The culture is restored because the thread is shared with later tests.
                Thread.CurrentThread.CurrentCulture = culture;
            }
        }

        [Fact]
        public void BrandWithoutAProductNamesHeaderIsReported()
        {
            bool failed = false;
            GlobalConsts.eErrorsNumbers err = GlobalConsts.eErrorsNumbers.eNoError;
            // The lines hold headers with one suffix only, and none of them names the brand
            // "OTHER", so construction reports the OEM section failure through the ref parameters.
            new OEM("OTHER", new[] { "[productsname-renrelor]", "F58=Radio", "[generalparamter-renrelor]", "Date=1.1.2020", "Version=1" }, ref failed, ref err);
            Assert.True(failed);
            Assert.Equal(GlobalConsts.eErrorsNumbers.eOEMSectionFailure, err);
        }

        [Fact]
        public void FractionOfAValueWithManyDecimalsIsItsDigits()
        {
            // 1/3 as a double prints as 0.333333333333333, and the fraction is those 15 digits
            // taken as a whole number.
            Assert.Equal(333333333333333, BraveRo.Extentions.Extensions.GetFraction(1.0 / 3));
        }

        [Fact]
        public void RoundedRatiosStayInsideTheirLimits()
        {
            // With the rounding type, 12 rounds up to 15 and 88 rounds down to 85.
            Assert.Equal(15, GlobalMethods.GetRounded(12, GlobalMethods.eRoundTypes.eRoundUpToFloor));
            Assert.Equal(85, GlobalMethods.GetRounded(88, GlobalMethods.eRoundTypes.eRoundDownToCeiling));
            // Rounding by half takes 13 to 15 in this case.
            Assert.Equal(15, GlobalMethods.GetRounded(13, GlobalMethods.eRoundTypes.eRoundByHalf));
            // In percentage mode, 4951 rounds to 5000.
            Assert.Equal(5000, GlobalMethods.GetRounded(4951, GlobalMethods.eRoundTypes.Percentage));
        }

        // ---- helpers ----

        /// <summary>Returns the control that IsIpParamsValid marks (-1 when valid).</summary>
        private static int CheckIp(string ip, string mask, string gateway)
        {
            // The message and the marked control come back through ref; control starts at -1 so an
            // untouched value means valid.
            string msg = "";
            int control = -1;
            bool valid = CValidateIPs.IsIpParamsValid(ip, "", mask, gateway, false, ref msg, ref control, false);
            // The bool result and the marked control must agree, -1 exactly when the validator
            // reports valid.
            Assert.Equal(valid, control == -1);
            return control;
        }

        private static List<cmpTDMPort> Ports(Control parent)
        {
            List<cmpTDMPort> ports = new List<cmpTDMPort>();
            // The search is depth-first; the children of a port control are not searched.
            foreach (Control c in parent.Controls)
            {
                if (c is cmpTDMPort)
                    ports.Add((cmpTDMPort)c);
                else
                    ports.AddRange(Ports(c));
            }
            return ports;
        }

        private static string NewTempDir()
        {
            // A unique name under the temp path; the folders are not deleted afterwards.
            string dir = Path.Combine(Path.GetTempPath(), "CommonCSTests_" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            return dir;
        }

        private static string RunConsole(Action action)
        {
            // Console.Out is process-wide, so it is saved here and restored no matter what the
            // action does.
            TextWriter original = Console.Out;
            StringWriter captured = new StringWriter();
            Console.SetOut(captured);
            // The finally block restores the console even when Invoke throws, for example with a
            // TargetInvocationException from the tool.
            try { action(); }
            finally { Console.SetOut(original); }
            // The captured text holds everything the action wrote to Console.Out while it was
            // redirected.
            return captured.ToString();
        }
    }
}
