using System;
using System.Diagnostics;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace FREEVPN
{
    partial class Form1 : System.Windows.Forms.Form
    {
        // Form overrides dispose to clean up the component list.
        [DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (disposing && components != null)
                {
                    components.Dispose();
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        //Требуется для конструктора форм Windows Forms
        private System.ComponentModel.IContainer components;

        //Примечание: следующая процедура является обязательной для конструктора форм Windows Forms
        //Для ее изменения используйте конструктор форм Windows Form.  
        //Не изменяйте ее в редакторе исходного кода.
        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            var resources = new System.ComponentModel.ComponentResourceManager(typeof(Form1));
            this.host = new System.Windows.Forms.TextBox();
            this.usrname = new System.Windows.Forms.TextBox();
            this.pswrd = new System.Windows.Forms.TextBox();
            this.cnct = new System.Windows.Forms.Button();
            this.dcnct = new System.Windows.Forms.Button();
            this.HostList = new System.Windows.Forms.ComboBox();
            this.WebText = new System.Windows.Forms.TextBox();
            this.SearchText = new System.Windows.Forms.TextBox();
            this.WebBrowser1 = new System.Windows.Forms.WebBrowser();
            this.SuspendLayout();
            // 
            // host
            // 
            this.host.Location = new System.Drawing.Point(12, 55);
            this.host.Name = "host";
            this.host.Size = new System.Drawing.Size(214, 20);
            this.host.TabIndex = 0;
            // 
            // usrname
            // 
            this.usrname.Location = new System.Drawing.Point(12, 98);
            this.usrname.Name = "usrname";
            this.usrname.Size = new System.Drawing.Size(214, 20);
            this.usrname.TabIndex = 1;
            // 
            // pswrd
            // 
            this.pswrd.Location = new System.Drawing.Point(12, 137);
            this.pswrd.Name = "pswrd";
            this.pswrd.Size = new System.Drawing.Size(214, 20);
            this.pswrd.TabIndex = 2;
            // 
            // cnct
            // 
            this.cnct.Location = new System.Drawing.Point(12, 177);
            this.cnct.Name = "cnct";
            this.cnct.Size = new System.Drawing.Size(100, 23);
            this.cnct.TabIndex = 3;
            this.cnct.Text = "Соед.";
            this.cnct.UseVisualStyleBackColor = true;
            // 
            // dcnct
            // 
            this.dcnct.Location = new System.Drawing.Point(126, 177);
            this.dcnct.Name = "dcnct";
            this.dcnct.Size = new System.Drawing.Size(100, 23);
            this.dcnct.TabIndex = 4;
            this.dcnct.Text = "Рассоед.";
            this.dcnct.UseVisualStyleBackColor = true;
            // 
            // HostList
            // 
            this.HostList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.HostList.FormattingEnabled = true;
            this.HostList.Items.AddRange(new object[] {
            "Англия",
            "Америка",
            "Канада",
            "Китай"});
            this.HostList.Location = new System.Drawing.Point(12, 12);
            this.HostList.Name = "HostList";
            this.HostList.Size = new System.Drawing.Size(214, 21);
            this.HostList.TabIndex = 5;
            // 
            // WebText
            // 
            this.WebText.Location = new System.Drawing.Point(256, 12);
            this.WebText.Multiline = true;
            this.WebText.Name = "WebText";
            this.WebText.Size = new System.Drawing.Size(421, 113);
            this.WebText.TabIndex = 6;
            // 
            // SearchText
            // 
            this.SearchText.Location = new System.Drawing.Point(256, 131);
            this.SearchText.Multiline = true;
            this.SearchText.Name = "SearchText";
            this.SearchText.Size = new System.Drawing.Size(421, 113);
            this.SearchText.TabIndex = 7;
            this.SearchText.Text = resources.GetString("SearchText.Text");
            // 
            // WebBrowser1
            // 
            this.WebBrowser1.Location = new System.Drawing.Point(232, 191);
            this.WebBrowser1.MinimumSize = new System.Drawing.Size(20, 20);
            this.WebBrowser1.Name = "WebBrowser1";
            this.WebBrowser1.ScriptErrorsSuppressed = true;
            this.WebBrowser1.Size = new System.Drawing.Size(250, 250);
            this.WebBrowser1.TabIndex = 8;
            this.WebBrowser1.Url = new System.Uri("http://www.freevpnnetwork.com", System.UriKind.Absolute);
            // 
            // Form1
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(684, 248);
            this.Controls.Add(this.WebBrowser1);
            this.Controls.Add(this.SearchText);
            this.Controls.Add(this.WebText);
            this.Controls.Add(this.HostList);
            this.Controls.Add(this.dcnct);
            this.Controls.Add(this.cnct);
            this.Controls.Add(this.pswrd);
            this.Controls.Add(this.usrname);
            this.Controls.Add(this.host);
            this.Name = "Form1";
            this.Text = "Form1";
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        private TextBox _host;

        internal virtual TextBox host
        {
            get { return _host; }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _host = value; }
        }

        private TextBox _usrname;

        internal virtual TextBox usrname
        {
            get { return _usrname; }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _usrname = value; }
        }

        private TextBox _pswrd;

        internal virtual TextBox pswrd
        {
            get { return _pswrd; }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _pswrd = value; }
        }

        private Button _cnct;

        internal virtual Button cnct
        {
            get { return _cnct; }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler obj = cnct_Click;
                Button temp = _cnct;
                if (temp != null)
                {
                    temp.Click -= obj;
                }

                _cnct = value;
                temp = _cnct;
                if (temp != null)
                {
                    temp.Click += obj;
                }
            }
        }

        private Button _dcnct;

        internal virtual Button dcnct
        {
            get { return _dcnct; }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler obj = dcnct_Click;
                Button temp = _dcnct;
                if (temp != null)
                {
                    temp.Click -= obj;
                }

                _dcnct = value;
                temp = _dcnct;
                if (temp != null)
                {
                    temp.Click += obj;
                }
            }
        }

        private ComboBox _HostList;

        internal virtual ComboBox HostList
        {
            get { return _HostList; }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler obj = HostList_SelectedIndexChanged;
                ComboBox temp = _HostList;
                if (temp != null)
                {
                    temp.SelectedIndexChanged -= obj;
                }

                _HostList = value;
                temp = _HostList;
                if (temp != null)
                {
                    temp.SelectedIndexChanged += obj;
                }
            }
        }

        private TextBox _WebText;

        internal virtual TextBox WebText
        {
            get { return _WebText; }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _WebText = value; }
        }

        private TextBox _SearchText;

        internal virtual TextBox SearchText
        {
            get { return _SearchText; }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _SearchText = value; }
        }

        private WebBrowser _WebBrowser1;

        internal virtual WebBrowser WebBrowser1
        {
            get { return _WebBrowser1; }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                WebBrowserDocumentCompletedEventHandler obj = WebBrowser1_DocumentCompleted;
                WebBrowser temp = _WebBrowser1;
                if (temp != null)
                {
                    temp.DocumentCompleted -= obj;
                }

                _WebBrowser1 = value;
                temp = _WebBrowser1;
                if (temp != null)
                {
                    temp.DocumentCompleted += obj;
                }
            }
        }
    }
}
