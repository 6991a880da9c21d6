Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer. 
    'Do not modify it using the code editor.
    Friend WithEvents btnRead As System.Windows.Forms.Button
    Friend WithEvents SettingList As System.Windows.Forms.ComboBox
    Friend WithEvents Result As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.SettingList = New System.Windows.Forms.ComboBox
        Me.Result = New System.Windows.Forms.Label
        Me.btnRead = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'SettingList
        '
        Me.SettingList.Anchor = ((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right)
        Me.SettingList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SettingList.Location = New System.Drawing.Point(9, 7)
        Me.SettingList.Name = "SettingList"
        Me.SettingList.Size = New System.Drawing.Size(198, 21)
        Me.SettingList.TabIndex = 6
        '
        'Result
        '
        Me.Result.Anchor = ((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right)
        Me.Result.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Result.Location = New System.Drawing.Point(9, 39)
        Me.Result.Name = "Result"
        Me.Result.Size = New System.Drawing.Size(198, 16)
        Me.Result.TabIndex = 5
        '
        'btnRead
        '
        Me.btnRead.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.btnRead.Location = New System.Drawing.Point(103, 62)
        Me.btnRead.Name = "btnRead"
        Me.btnRead.Size = New System.Drawing.Size(104, 24)
        Me.btnRead.TabIndex = 4
        Me.btnRead.Text = "Read..."
        '
        'Form1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(216, 93)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.SettingList, Me.Result, Me.btnRead})
        Me.MinimumSize = New System.Drawing.Size(224, 120)
        Me.Name = "Form1"
        Me.Text = "AppSettings Tester"
        Me.ResumeLayout(False)

    End Sub

End Class
