Partial Class khSpellCheck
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
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents rtbSentence As System.Windows.Forms.RichTextBox
    Friend WithEvents suggestedList As System.Windows.Forms.ListBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tbReplaceWith As System.Windows.Forms.TextBox
    Friend WithEvents btnIgnoreOnce As System.Windows.Forms.Button
    Friend WithEvents btnIgnoreAll As System.Windows.Forms.Button
    Friend WithEvents btnChange As System.Windows.Forms.Button
    Friend WithEvents BtnAutoCorrect As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents BtnOk As System.Windows.Forms.Button
    Friend WithEvents BtnChangeAll As System.Windows.Forms.Button
    Friend WithEvents lbl As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents radioPLC As System.Windows.Forms.RadioButton
    Friend WithEvents radioChounnat As System.Windows.Forms.RadioButton
    Friend WithEvents lbDictionary As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.rtbSentence = New System.Windows.Forms.RichTextBox()
        Me.btnIgnoreOnce = New System.Windows.Forms.Button()
        Me.btnIgnoreAll = New System.Windows.Forms.Button()
        Me.btnChange = New System.Windows.Forms.Button()
        Me.BtnAutoCorrect = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.BtnOk = New System.Windows.Forms.Button()
        Me.suggestedList = New System.Windows.Forms.ListBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.tbReplaceWith = New System.Windows.Forms.TextBox()
        Me.BtnChangeAll = New System.Windows.Forms.Button()
        Me.lbl = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.radioPLC = New System.Windows.Forms.RadioButton()
        Me.radioChounnat = New System.Windows.Forms.RadioButton()
        Me.lbDictionary = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'rtbSentence
        '
        Me.rtbSentence.Font = New System.Drawing.Font("Khmer Kep", 8.249999!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtbSentence.Location = New System.Drawing.Point(8, 80)
        Me.rtbSentence.Name = "rtbSentence"
        Me.rtbSentence.Size = New System.Drawing.Size(333, 160)
        Me.rtbSentence.TabIndex = 0
        Me.rtbSentence.Text = ""
        '
        'btnIgnoreOnce
        '
        Me.btnIgnoreOnce.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnIgnoreOnce.Location = New System.Drawing.Point(358, 148)
        Me.btnIgnoreOnce.Name = "btnIgnoreOnce"
        Me.btnIgnoreOnce.Size = New System.Drawing.Size(96, 28)
        Me.btnIgnoreOnce.TabIndex = 4
        Me.btnIgnoreOnce.Text = "Ignore Once"
        '
        'btnIgnoreAll
        '
        Me.btnIgnoreAll.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnIgnoreAll.Location = New System.Drawing.Point(358, 182)
        Me.btnIgnoreAll.Name = "btnIgnoreAll"
        Me.btnIgnoreAll.Size = New System.Drawing.Size(96, 28)
        Me.btnIgnoreAll.TabIndex = 5
        Me.btnIgnoreAll.Text = "Ignore All"
        '
        'btnChange
        '
        Me.btnChange.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnChange.Location = New System.Drawing.Point(358, 80)
        Me.btnChange.Name = "btnChange"
        Me.btnChange.Size = New System.Drawing.Size(96, 28)
        Me.btnChange.TabIndex = 2
        Me.btnChange.Text = "Change"
        '
        'BtnAutoCorrect
        '
        Me.BtnAutoCorrect.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BtnAutoCorrect.Location = New System.Drawing.Point(358, 216)
        Me.BtnAutoCorrect.Name = "BtnAutoCorrect"
        Me.BtnAutoCorrect.Size = New System.Drawing.Size(96, 28)
        Me.BtnAutoCorrect.TabIndex = 6
        Me.BtnAutoCorrect.Text = "AutoCorrect"
        '
        'btnCancel
        '
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.btnCancel.Location = New System.Drawing.Point(358, 387)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(96, 29)
        Me.btnCancel.TabIndex = 8
        Me.btnCancel.Text = "Cancel"
        '
        'BtnOk
        '
        Me.BtnOk.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BtnOk.Location = New System.Drawing.Point(358, 351)
        Me.BtnOk.Name = "BtnOk"
        Me.BtnOk.Size = New System.Drawing.Size(96, 29)
        Me.BtnOk.TabIndex = 7
        Me.BtnOk.Text = "OK"
        '
        'suggestedList
        '
        Me.suggestedList.Font = New System.Drawing.Font("Khmer Kep", 8.249999!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.suggestedList.ItemHeight = 23
        Me.suggestedList.Location = New System.Drawing.Point(8, 320)
        Me.suggestedList.Name = "suggestedList"
        Me.suggestedList.Size = New System.Drawing.Size(333, 96)
        Me.suggestedList.TabIndex = 7
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Times New Roman", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(8, 301)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(128, 16)
        Me.Label3.TabIndex = 16
        Me.Label3.Text = "Suggested Words"
        '
        'Label5
        '
        Me.Label5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label5.Font = New System.Drawing.Font("Times New Roman", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(8, 242)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(128, 23)
        Me.Label5.TabIndex = 16
        Me.Label5.Text = "Replace with"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label6.Font = New System.Drawing.Font("Times New Roman", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(10, 57)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(111, 18)
        Me.Label6.TabIndex = 17
        Me.Label6.Text = "Text to check spell"
        '
        'tbReplaceWith
        '
        Me.tbReplaceWith.Font = New System.Drawing.Font("Khmer Kep", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbReplaceWith.Location = New System.Drawing.Point(8, 264)
        Me.tbReplaceWith.Name = "tbReplaceWith"
        Me.tbReplaceWith.Size = New System.Drawing.Size(333, 32)
        Me.tbReplaceWith.TabIndex = 15
        Me.tbReplaceWith.Text = ""
        '
        'BtnChangeAll
        '
        Me.BtnChangeAll.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BtnChangeAll.Location = New System.Drawing.Point(358, 114)
        Me.BtnChangeAll.Name = "BtnChangeAll"
        Me.BtnChangeAll.Size = New System.Drawing.Size(96, 28)
        Me.BtnChangeAll.TabIndex = 3
        Me.BtnChangeAll.Text = "Change All"
        '
        'lbl
        '
        Me.lbl.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbl.Font = New System.Drawing.Font("Khmer Kep", 8.249999!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl.Location = New System.Drawing.Point(12, 426)
        Me.lbl.Name = "lbl"
        Me.lbl.Size = New System.Drawing.Size(120, 24)
        Me.lbl.TabIndex = 20
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Times New Roman", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.Highlight
        Me.Label1.Location = New System.Drawing.Point(6, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(450, 30)
        Me.Label1.TabIndex = 21
        Me.Label1.Text = "Khmer Unicode spell checker"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.radioPLC)
        Me.Panel1.Controls.Add(Me.radioChounnat)
        Me.Panel1.Location = New System.Drawing.Point(480, 344)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(96, 72)
        Me.Panel1.TabIndex = 22
        Me.Panel1.Visible = False
        '
        'radioPLC
        '
        Me.radioPLC.Checked = True
        Me.radioPLC.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.radioPLC.Location = New System.Drawing.Point(11, 8)
        Me.radioPLC.Name = "radioPLC"
        Me.radioPLC.TabIndex = 24
        Me.radioPLC.TabStop = True
        Me.radioPLC.Text = "PLC"
        '
        'radioChounnat
        '
        Me.radioChounnat.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.radioChounnat.Location = New System.Drawing.Point(11, 32)
        Me.radioChounnat.Name = "radioChounnat"
        Me.radioChounnat.Size = New System.Drawing.Size(124, 24)
        Me.radioChounnat.TabIndex = 23
        Me.radioChounnat.Text = "Chounnat"
        '
        'lbDictionary
        '
        Me.lbDictionary.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbDictionary.Font = New System.Drawing.Font("Khmer Kep", 8.249999!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbDictionary.Location = New System.Drawing.Point(10, 457)
        Me.lbDictionary.Name = "lbDictionary"
        Me.lbDictionary.Size = New System.Drawing.Size(444, 23)
        Me.lbDictionary.TabIndex = 20
        Me.lbDictionary.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lbDictionary.Visible = False
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Times New Roman", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(480, 319)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(128, 16)
        Me.Label2.TabIndex = 16
        Me.Label2.Text = "Choose  Dictionary"
        Me.Label2.Visible = False
        '
        'khSpellCheck
        '
        Me.AccessibleName = ""
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(462, 483)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lbl)
        Me.Controls.Add(Me.tbReplaceWith)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.suggestedList)
        Me.Controls.Add(Me.btnIgnoreOnce)
        Me.Controls.Add(Me.rtbSentence)
        Me.Controls.Add(Me.btnIgnoreAll)
        Me.Controls.Add(Me.btnChange)
        Me.Controls.Add(Me.BtnAutoCorrect)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.BtnOk)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.BtnChangeAll)
        Me.Controls.Add(Me.lbDictionary)
        Me.Controls.Add(Me.Label2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.Name = "khSpellCheck"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Sample Language Lab (SLL) - Excel Beta version"
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
