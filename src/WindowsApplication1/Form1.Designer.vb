Namespace WindowsApplication1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                Disconnect()
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.StartButton = New System.Windows.Forms.Button()
        Me.EndButton = New System.Windows.Forms.Button()
        Me.Status = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.RasPhoneBook1 = New DotRas.RasPhoneBook(Me.components)
        Me.RasDialer1 = New DotRas.RasDialer(Me.components)
        Me.RasConnectionWatcher1 = New DotRas.RasConnectionWatcher(Me.components)
        Me.SessionExpireTimer = New System.Windows.Forms.Timer(Me.components)
        CType(Me.RasConnectionWatcher1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'StartButton
        '
        Me.StartButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StartButton.ForeColor = System.Drawing.Color.Green
        Me.StartButton.Location = New System.Drawing.Point(27, 101)
        Me.StartButton.Name = "StartButton"
        Me.StartButton.Size = New System.Drawing.Size(101, 23)
        Me.StartButton.TabIndex = 0
        Me.StartButton.Text = "CONNECT"
        Me.StartButton.UseVisualStyleBackColor = True
        '
        'EndButton
        '
        Me.EndButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EndButton.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.EndButton.Location = New System.Drawing.Point(144, 101)
        Me.EndButton.Name = "EndButton"
        Me.EndButton.Size = New System.Drawing.Size(101, 23)
        Me.EndButton.TabIndex = 1
        Me.EndButton.Text = "DISCONNECT"
        Me.EndButton.UseVisualStyleBackColor = True
        '
        'Status
        '
        Me.Status.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Status.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Status.Location = New System.Drawing.Point(12, 20)
        Me.Status.Name = "Status"
        Me.Status.Size = New System.Drawing.Size(268, 77)
        Me.Status.TabIndex = 2
        Me.Status.Text = "Status"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Label1.Location = New System.Drawing.Point(0, 141)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(292, 116)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = resources.GetString("Label1.Text")
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'RasDialer1
        '
        Me.RasDialer1.Credentials = Nothing
        Me.RasDialer1.EapOptions = New DotRas.RasEapOptions(False, False, False)
        Me.RasDialer1.Options = New DotRas.RasDialOptions(False, False, False, False, False, False, False, False, False, False, False)
        Me.RasDialer1.SynchronizingObject = Me
        '
        'RasConnectionWatcher1
        '
        Me.RasConnectionWatcher1.EnableRaisingEvents = True
        Me.RasConnectionWatcher1.Handle = Nothing
        Me.RasConnectionWatcher1.SynchronizingObject = Me
        '
        'SessionExpireTimer
        '
        Me.SessionExpireTimer.Interval = 1000
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(292, 257)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Status)
        Me.Controls.Add(Me.EndButton)
        Me.Controls.Add(Me.StartButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.Text = "Free VPN"
        CType(Me.RasConnectionWatcher1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents StartButton As System.Windows.Forms.Button
    Friend WithEvents EndButton As System.Windows.Forms.Button
    Friend WithEvents Status As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents RasPhoneBook1 As DotRas.RasPhoneBook
    Friend WithEvents RasDialer1 As DotRas.RasDialer
    Friend WithEvents RasConnectionWatcher1 As DotRas.RasConnectionWatcher
    Friend WithEvents SessionExpireTimer As System.Windows.Forms.Timer

End Class
End Namespace
