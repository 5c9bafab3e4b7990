/*
 * Drives Form1 through its controls: tests show a form, set text or a selection, click buttons,
 * then check list items, field text, button states, the written phone-book file or the message box
 * text. Non-public members are reached by reflection.
 */
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Xunit;

namespace FREEVPN.Tests
{
    // Runs with stubs/ on PATH and MONO_IOMAP=all, as the README's test command sets them.
    public class Form1Tests
    {
        /// <summary>
        /// Pumping messages after Show lets start-up events run before controls are read.
        /// </summary>
        static Form1 Open()
        {
            var form = new Form1();
            form.Show();
            Application.DoEvents();
            return form;
        }

        // Clicks the button and returns the text of the message box that the click shows, closing it.
        static string ClickAndReadBox(Form1 form, Button button)
        {
            string text = null;
            // A Windows Forms timer ticks on the UI thread, so it fires inside the box's modal
            // loop while PerformClick waits.
            var timer = new Timer { Interval = 100 };
            timer.Tick += (sender, e) =>
            {
                foreach (Form open in Application.OpenForms)
                {
                    // Any open form other than the one under test is taken as the message box.
                    if (open == form) continue;
                    // GetField returns null if the dialog type has no such field, and GetValue
                    // then throws.
                    text = (string)open.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(open);
                    // Stopping first keeps a later tick from reading and closing another window.
                    timer.Stop();
                    open.Close();
                    return;
                }
            };
            timer.Start();
            button.PerformClick();
            timer.Dispose();
            return text;
        }

        [Fact]
        public void StartShowsTheCountriesAndAnEmptyPassword()
        {
            using (var form = Open())
            {
                Assert.Equal(new object[] { "Англия", "Америка", "Канада", "Китай" }, form.HostList.Items.Cast<object>());
                Assert.Equal("", form.pswrd.Text);
            }
        }

        [Fact]
        public void PickingAServerFillsHostAndUser()
        {
            using (var form = Open())
            {
                // Index 2 is Канада; setting it raises the selection event that fills both boxes.
                form.HostList.SelectedIndex = 2;
                Assert.Equal("184.107.164.108", form.host.Text);
                Assert.Equal("freevpnnetwork.com", form.usrname.Text);
            }
        }

        [Fact]
        public void ConnectDialsTheHostAndSwapsTheButtons()
        {
            using (var form = Open())
            {
                form.host.Text = "127.0.0.1";
                form.usrname.Text = "freevpnnetwork.com";
                form.pswrd.Text = "secret";
                Assert.Equal("Соединение успешно установлено!", ClickAndReadBox(form, form.cnct));
                string book = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "vpnconnector", "connection.pbk");
                // The server address must be the last thing written to the entry.
                Assert.EndsWith("PhoneNumber=127.0.0.1", File.ReadAllText(book));
                Assert.Contains("Device=WAN Miniport (PPTP)", File.ReadAllText(book));
                Assert.False(form.cnct.Enabled);
                Assert.True(form.dcnct.Enabled);
            }
        }

        [Fact]
        public void ConnectWithoutPasswordFailsAndKeepsTheButtons()
        {
            using (var form = Open())
            {
                form.host.Text = "127.0.0.1";
                form.usrname.Text = "freevpnnetwork.com";
                Assert.Equal("Соединение не установлено!", ClickAndReadBox(form, form.cnct));
                Assert.True(form.cnct.Enabled);
            }
        }

        [Fact]
        public void QuoteArgumentEscapesQuotesAndTrailingBackslashes()
        {
            var quote = typeof(Form1).GetMethod("QuoteArgument", BindingFlags.NonPublic | BindingFlags.Static);
            // With a, backslash, quote, b, the backslash doubles and the quote is escaped, wrapped
            // in quotes.
            Assert.Equal("\"a\\\\\\\"b\"", quote.Invoke(null, new object[] { "a\\\"b" }));
            // A trailing backslash is doubled so it cannot escape the closing quote.
            Assert.Equal("\"ab\\\\\"", quote.Invoke(null, new object[] { "ab\\" }));
            Assert.Equal("\"\"", quote.Invoke(null, new object[] { null }));
        }

        [Fact]
        public void DosWinUndoesTheCodePage1251ReadingOf866()
        {
            var text = "Установлена связь с VPN";
            // Encoding as code page 866 and decoding as 1251 yields the garbled text that Dos_Win
            // must turn back into the original.
            var read = System.Text.Encoding.GetEncoding(1251).GetString(System.Text.Encoding.GetEncoding(866).GetBytes(text));
            using (var form = new Form1())
                Assert.Equal(text, form.Dos_Win(read));
        }
    }
}
