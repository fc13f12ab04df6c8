using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using ComStandIns;
using DlgVerifyCtrl;
using Xunit;

namespace CSharp.Tests
{
    /// <summary>
    /// 011 DlgVerifyCtrl's jobs through its own dialog, with 029 ImgVerify reading the sample export
    /// through the COM stand-ins.
    /// </summary>
    public class DlgVerifyTests
    {
        /// <summary>
        /// Reaches the dialog's designer controls and private members, which are instance fields
        /// and methods that are not public.
        /// </summary>
        private const BindingFlags Private = BindingFlags.NonPublic | BindingFlags.Instance;

        public DlgVerifyTests()
        {
            ComServers.Register();
        }

        private static string Data(string name)
        {
            // Walks up from the test binary's folder one parent at a time until a tests/data
            // folder holding the named file is found, so the tests run from any output depth.
            var d = new DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory);
            while (!File.Exists(Path.Combine(d.FullName, "tests", "data", name))) d = d.Parent;
            return Path.Combine(d.FullName, "tests", "data", name);
        }

        /// <summary>
        /// Reads a private instance field by its exact name and casts it to T, so a renamed control
        /// or field breaks the test here.
        /// </summary>
        private static T Field<T>(object o, string name) => (T)o.GetType().GetField(name, Private).GetValue(o);

        /// <summary>
        /// Calls processFile as the Open button would; anything it throws comes back wrapped in a
        /// TargetInvocationException.
        /// </summary>
        private static void ProcessFile(DlgVerify dlg, string file) =>
            typeof(DlgVerify).GetMethod("processFile", Private).Invoke(dlg, new object[] { file });

        /// <summary>Opens the export (the sample unless another is given) as the Open button does and lets the dialog's timer
        /// run until Passed or Failed shows.</summary>
        private static DlgVerify OpenSample(string file = null)
        {
            var dlg = new DlgVerify();
            dlg.Show();
            // processFile runs after Show so the dialog's handle and timer exist when it starts.
            ProcessFile(dlg, file ?? Data("sample.img"));
            Label passed = Field<Label>(dlg, "lblPassed");
            // lblPassed carries both outcomes (its Text reads Failed in the failing test), so
            // waiting for it to become visible covers either result. DoEvents every 10 ms lets the
            // dialog's timer tick, and the loop gives up after 20 seconds either way.
            for (DateTime until = DateTime.Now.AddSeconds(20); !passed.Visible && DateTime.Now < until; Thread.Sleep(10))
                Application.DoEvents();
            return dlg;
        }

        [Fact]
        public void OpeningAnExportListsItsStreamsAndShowsPassed()
        {
            using (DlgVerify dlg = OpenSample())
            {
                Assert.True(Field<Label>(dlg, "lblPassed").Visible);
                Assert.Equal("Harbour Gate NVR", Field<Label>(dlg, "lblSystemNameTxt").Text);
                // Skips the grid's empty new-row line and joins each row's cell values with "|" so
                // a whole row compares as one string.
                string[] rows = Field<DataGridView>(dlg, "dataGridStreamInfo").Rows.Cast<DataGridViewRow>().Where(r => !r.IsNewRow)
                    .Select(r => string.Join("|", r.Cells.Cast<DataGridViewCell>().Select(c => c.Value))).ToArray();
                // Times are UTC+60 min; the video count starts at its first key frame, the start second comes
                // from the stream's first frame and the hundredths from that key frame.
                Assert.Equal(new[]
                {
                    "Video 01|Gate camera|" + new DateTime(2024, 3, 5, 11, 14, 59, 200) + "|" + new DateTime(2024, 3, 5, 11, 15, 3, 370) + "|7",
                    "Audio 01|Gate microphone|" + new DateTime(2024, 3, 5, 11, 15, 0, 50) + "|" + new DateTime(2024, 3, 5, 11, 15, 3, 50) + "|4",
                    "Text 01|Barrier log|" + new DateTime(2024, 3, 5, 11, 15, 0, 500) + "|" + new DateTime(2024, 3, 5, 11, 15, 2, 900) + "|2",
                }, rows);
                // The opened file's name, folder and size, as ImgVerify tells them.
                var lib = Field<com.ImgVerify.ImgVerify>(dlg, "mImgVerifyLib");
                // The sample is 568 bytes, so 568 / 1024 = 0.5546875 formats with F2 in the
                // current culture as 0.55 KB.
                Assert.Equal(new[] { "sample.img", Path.GetDirectoryName(Data("sample.img")), (568 / 1024.0).ToString("F2") + " KB" },
                    new[] { lib.FileName, lib.FilePath, lib.FileSize });
            }
        }

        [Fact]
        public void AStreamThatFailsVerificationShowsFailed()
        {
            // The video stream has no key frame, so its verification fails.
            string file = Path.Combine(Path.GetTempPath(), "DlgVerifyTests-nokey.img");
            // The file has a valid header and one video stream with a single frame, which is
            // enough for the dialog to reach a verification result.
            File.WriteAllText(file, "VELNERIO EXPORT\nSITE Gate\nTIMEZONE 0\nSTREAM VIDEO 0 Gate camera\nFRAME 2024-03-05T10:15:00.00 -\n");
            using (DlgVerify dlg = OpenSample(file))
                Assert.Equal("Failed", Field<Label>(dlg, "lblPassed").Text);
            File.Delete(file);
        }

        [Fact]
        public void OpeningAnIsoShowsItsMd5()
        {
            using (var dlg = new DlgVerify())
            {
                dlg.Show();
                // Nothing is pumped after the call, so the ISO's checksum and labels must already
                // be set when processFile returns.
                ProcessFile(dlg, Data("sample.iso"));
                Assert.Equal("861797C528A358E902A372D018726F0E", Field<Label>(dlg, "lblCheckSumValue").Text);
                Assert.True(Field<Label>(dlg, "lblCheckSumTextMsg").Visible);
                // An ISO has no export metadata, so the system name stays N/A.
                Assert.Equal("N/A", Field<Label>(dlg, "lblSystemNameTxt").Text);
            }
        }

        [Fact]
        public void CloseClosesTheDialogAndTheExport()
        {
            DlgVerify dlg = OpenSample();
            // Follows two private fields to the stream reader inside ImgVerify; IsOpen reads 1
            // while the export is open and 0 once it is closed.
            var reader = Field<MelroVik.IVelnerioVDBStreamImp>(Field<com.ImgVerify.ImgVerify>(dlg, "mImgVerifyLib"), "mVDBStream");
            Assert.Equal(1, reader.IsOpen);
            // No using block here because the button itself must dispose the dialog and close the
            // reader.
            Field<Button>(dlg, "btnClose").PerformClick();
            Assert.True(dlg.IsDisposed);
            Assert.Equal(0, reader.IsOpen);
        }

        /// <summary>
        /// The first case has the right extension but content that cannot be opened. The second has
        /// export content behind the wrong extension, so the extension check alone decides the
        /// message.
        /// </summary>
        [Theory]
        [InlineData("plain.img", "A text file, not an export\n", "Could not open ACC IMG file!")]
        [InlineData("sample.txt", "VELNERIO EXPORT\n", "Unknown file extension!")]
        public void AFileThatIsNoExportShowsWhy(string name, string content, string message)
        {
            string file = Path.Combine(Path.GetTempPath(), "DlgVerifyTests-" + name);
            File.WriteAllText(file, content);
            string shown = null;
            using (var dlg = new DlgVerify())
            using (var closer = new System.Windows.Forms.Timer { Interval = 50 })
            {
                dlg.Show();
                closer.Tick += (s, e) =>
                {
                    // The message box shows as a form whose type is named MessageBoxForm and keeps
                    // its text in the private field msgbox_text. The tick returns until that form
                    // appears, polling every 50 ms.
                    Form box = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.GetType().Name == "MessageBoxForm");
                    if (box == null) return;
                    shown = (string)box.GetType().GetField("msgbox_text", Private).GetValue(box);
                    box.Close();
                };
                closer.Start();
                // Blocks until the timer has read and closed the message box.
                ProcessFile(dlg, file);
                Assert.Equal(message, shown);
                Assert.False(Field<Label>(dlg, "lblPassed").Visible);
            }
            File.Delete(file);
        }
    }
}
