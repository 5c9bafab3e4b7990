/*
 * A form that connects to and disconnects from a PPTP VPN by running the Windows rasdial tool. An
 * embedded browser loads a page whose body text is stripped down to four passwords stored in
 * fields. Choosing a server in the list fills the host, user and password boxes from those fields.
 * Connect writes a phonebook file and passes the boxes to rasdial, while disconnect and closing
 * the form both write and run a batch file that hangs up.
 */
using Microsoft.VisualBasic;
using System;
using System.Diagnostics;
using System.IO;
using System.Text;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using Microsoft.VisualBasic.CompilerServices;

namespace FREEVPN
{
    [DesignerGenerated()]
    public partial class Form1 : Form
    {
        /// <summary>
        /// Each field stays null until the page has loaded and matched, so picking a server before
        /// then leaves the password box empty.
        /// </summary>
        private string UKPassw;
        private string USPassw;
        private string CAPassw;
        private string CHPassw;

        /// <summary>
        /// The Load and FormClosing handlers are attached here; the control events are attached by
        /// the property setters that InitializeComponent assigns.
        /// </summary>
        public Form1()
        {
            FormClosing += Form1_FormClosing;
            Load += Form1_Load;
            InitializeComponent();
        }

        /// <summary>
        /// Gets the string's code page 1251 bytes, treats them as code page 866 bytes, converts
        /// them to 1251 and decodes them, so the Russian text in rasdial output can be matched
        /// below.
        /// </summary>
        public string Dos_Win(string DosStr)
        {
            byte[] DosBytes = Encoding.GetEncoding(1251).GetBytes(DosStr);
            byte[] WinBytes = Encoding.Convert(Encoding.GetEncoding(866), Encoding.GetEncoding(1251), DosBytes);
            return Encoding.GetEncoding(1251).GetString(WinBytes);
        }

        /// <summary>
        /// Wraps a value in double quotes for a command line: backslashes before a quote are
        /// doubled and the quote escaped, so a\"b becomes "a\\\"b", and trailing backslashes are
        /// doubled, so c:\ becomes "c:\\", which keeps the closing quote intact. Null becomes "".
        /// </summary>
        private static string QuoteArgument(string value)
        {
            value = Regex.Replace(value ?? "", @"(\\*)""", @"$1$1\""");
            value = Regex.Replace(value, @"(\\+)$", @"$1$1");
            return "\"" + value + "\"";
        }

        /// <summary>
        /// Hangs up every connection on close through the same batch file as the disconnect button,
        /// and blocks until it exits.
        /// </summary>
        private void Form1_FormClosing(object sender, FormClosingEventArgs e)
        {
            if (!Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.Personal) + @"\vpnconnector"))
                Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.Personal) + @"\vpnconnector");

            File.WriteAllText(Environment.GetFolderPath(Environment.SpecialFolder.Personal) + @"\vpnconnector\disconnect.bat", "rasdial/d");

            var process = new Process();
            process.StartInfo.FileName = Environment.GetFolderPath(Environment.SpecialFolder.Personal) + @"\vpnconnector\disconnect.bat";
            process.StartInfo.WindowStyle = ProcessWindowStyle.Normal;
            process.Start();
            process.WaitForExit();
            process.Dispose();

            cnct.Enabled = true;
            dcnct.Enabled = false;
        }

        private void cnct_Click(object sender, EventArgs e)
        {
            if (!Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.Personal) + @"\vpnconnector"))
                Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.Personal) + @"\vpnconnector");

            // The phonebook holds one entry named VPN whose PhoneNumber is the host box text; the
            // arguments below dial that entry by name.
            File.WriteAllText(Environment.GetFolderPath(Environment.SpecialFolder.Personal) + @"\vpnconnector\connection.pbk",
                              "[VPN]\r\nMEDIA=rastapi\r\nPort=VPN2-0\r\nDevice=WAN Miniport (PPTP)\r\nDEVICE=vpn\r\nPhoneNumber=" +
                              host.Text);

            string arguments = "\"VPN\" " + QuoteArgument(usrname.Text) + " " + QuoteArgument(pswrd.Text) + " /phonebook:\"" +
                               Environment.GetFolderPath(Environment.SpecialFolder.Personal) + @"\vpnconnector\connection.pbk" + "\"";

            var process = new Process();
            process.StartInfo.FileName = "rasdial";
            process.StartInfo.Arguments = arguments;
            process.StartInfo.WindowStyle = ProcessWindowStyle.Hidden;
            process.StartInfo.UseShellExecute = false;
            process.StartInfo.RedirectStandardOutput = true;
            process.StartInfo.CreateNoWindow = true;
            process.Start();
            // Output is read to the end before WaitForExit, so a full pipe cannot stall rasdial
            // while the form waits on it.
            string output = process.StandardOutput.ReadToEnd();
            process.WaitForExit();
            process.Dispose();
            string decodedOutput = Dos_Win(output);

            // Success is judged only by this phrase in the decoded output, not by the exit code.
            if (decodedOutput.Contains("Установлена связь с VPN"))
            {
                Interaction.MsgBox("Соединение успешно установлено!", MsgBoxStyle.OkOnly);
                cnct.Enabled = false;
                dcnct.Enabled = true;
            }
            else
            {
                Interaction.MsgBox("Соединение не установлено!", MsgBoxStyle.OkOnly);
            }
        }

        /// <summary>
        /// The batch file is rewritten on each click, so it exists even if the folder was removed.
        /// </summary>
        private void dcnct_Click(object sender, EventArgs e)
        {
            if (!Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.Personal) + @"\vpnconnector"))
                Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.Personal) + @"\vpnconnector");

            File.WriteAllText(Environment.GetFolderPath(Environment.SpecialFolder.Personal) + @"\vpnconnector\disconnect.bat", "rasdial/d");

            var process = new Process();
            process.StartInfo.FileName = Environment.GetFolderPath(Environment.SpecialFolder.Personal) + @"\vpnconnector\disconnect.bat";
            process.StartInfo.WindowStyle = ProcessWindowStyle.Normal;
            process.Start();
            process.WaitForExit();
            process.Dispose();

            cnct.Enabled = true;
            dcnct.Enabled = false;
        }

        private void Form1_Load(object sender, EventArgs e)
        {
            pswrd.Text = "";
        }

        /// <summary>
        /// Indexes 0 to 3 follow the list order England, America, Canada, China, matching the UK,
        /// US, CA and CH fields.
        /// </summary>
        private void HostList_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (HostList.SelectedIndex == 0)
            {
                host.Text = "77.92.87.170";
                usrname.Text = "freevpnnetwork.com";
                pswrd.Text = UKPassw;
            }

            if (HostList.SelectedIndex == 1)
            {
                host.Text = "65.60.11.19";
                usrname.Text = "freevpnnetwork.com";
                pswrd.Text = USPassw;
            }

            if (HostList.SelectedIndex == 2)
            {
                host.Text = "184.107.164.108";
                usrname.Text = "freevpnnetwork.com";
                pswrd.Text = CAPassw;
            }

            if (HostList.SelectedIndex == 3)
            {
                host.Text = "161.202.39.248";
                usrname.Text = "freevpnnetwork.com";
                pswrd.Text = CHPassw;
            }
        }

        private void WebBrowser1_DocumentCompleted(object sender, WebBrowserDocumentCompletedEventArgs e)
        {
            WebText.Text = WebBrowser1.Document.Body.InnerText;

            string pageText = WebText.Text;

            // The page is parsed only when it contains this server row, spaces included.
            if (WebText.Text.Contains("CA - Montreal - Quebec184.107.164.108PPTPfreevpnnetwork.com"))
            {
                pageText = Strings.Replace(pageText, SearchText.Text, "");

                // Spaces are stripped before the row removals below, which is why those rows are
                // written without spaces.
                pageText = Strings.Replace(pageText, " ", "");

                pageText = Strings.Replace(pageText, "US-Illinois-Chicago65.60.11.19PPTPfreevpnnetwork.com", "");
                pageText = Strings.Replace(pageText, "UK-England-London77.92.87.170PPTPfreevpnnetwork.com", "");
                pageText = Strings.Replace(pageText, "CA-Montreal-Quebec184.107.164.108PPTPfreevpnnetwork.com", "");
                pageText = Strings.Replace(pageText, "HK-HongKong-China161.202.39.248PPTPfreevpnnetwork.com", "");

                WebText.Text = pageText;
                // After the removals the password lines sit at indexes 0, 1, 3 and 5, so at least
                // six lines must remain.
                USPassw = WebText.Lines[0];
                UKPassw = WebText.Lines[1];
                CAPassw = WebText.Lines[3];
                CHPassw = WebText.Lines[5];
            }
        }
    }
}
