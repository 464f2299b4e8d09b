<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmMain
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
        'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents _optChoice_0 As System.Windows.Forms.RadioButton
    Public WithEvents cmbWeek As System.Windows.Forms.ComboBox
    Public WithEvents cmdCopy As System.Windows.Forms.Button
    Public WithEvents txtPickList As System.Windows.Forms.TextBox
    Public WithEvents _CbxPoList_1 As System.Windows.Forms.CheckBox
    Public WithEvents _txtPoList_1 As System.Windows.Forms.TextBox
    Public WithEvents _cmdPoListRef_1 As System.Windows.Forms.Button
    Public WithEvents _cmdPoListExe_1 As System.Windows.Forms.Button
    Public WithEvents _CbxPoList_0 As System.Windows.Forms.CheckBox
    Public WithEvents cmdQuit As System.Windows.Forms.Button
    Public dlgPoListOpen As System.Windows.Forms.OpenFileDialog
    Public WithEvents cmdPickUp As System.Windows.Forms.Button
    Public WithEvents _cmdPoListExe_0 As System.Windows.Forms.Button
    Public WithEvents _cmdPoListRef_0 As System.Windows.Forms.Button
    Public WithEvents _txtPoList_0 As System.Windows.Forms.TextBox
    Public WithEvents WebBrowser1 As MSHTML.WebBrowser
    Public WithEvents _optChoice_1 As System.Windows.Forms.RadioButton
    Public WithEvents lblState As System.Windows.Forms.Label
    Public WithEvents lblResult As System.Windows.Forms.Label
    Public WithEvents _lblPoList_1 As System.Windows.Forms.Label
    Public WithEvents _lblPoList_0 As System.Windows.Forms.Label
    Public WithEvents CbxPoList As Microsoft.VisualBasic.Compatibility.VB6.CheckBoxArray
    Public WithEvents cmdPoListExe As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
    Public WithEvents cmdPoListRef As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
    Public WithEvents lblPoList As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    Public WithEvents optChoice As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
    Public WithEvents txtPoList As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me._optChoice_0 = New System.Windows.Forms.RadioButton
        Me.cmbWeek = New System.Windows.Forms.ComboBox
        Me.cmdCopy = New System.Windows.Forms.Button
        Me.txtPickList = New System.Windows.Forms.TextBox
        Me._CbxPoList_1 = New System.Windows.Forms.CheckBox
        Me._txtPoList_1 = New System.Windows.Forms.TextBox
        Me._cmdPoListRef_1 = New System.Windows.Forms.Button
        Me._cmdPoListExe_1 = New System.Windows.Forms.Button
        Me._CbxPoList_0 = New System.Windows.Forms.CheckBox
        Me.cmdQuit = New System.Windows.Forms.Button
        Me.dlgPoListOpen = New System.Windows.Forms.OpenFileDialog
        Me.cmdPickUp = New System.Windows.Forms.Button
        Me._cmdPoListExe_0 = New System.Windows.Forms.Button
        Me._cmdPoListRef_0 = New System.Windows.Forms.Button
        Me._txtPoList_0 = New System.Windows.Forms.TextBox
        Me.WebBrowser1 = New MSHTML.WebBrowser
        Me._optChoice_1 = New System.Windows.Forms.RadioButton
        Me.lblState = New System.Windows.Forms.Label
        Me.lblResult = New System.Windows.Forms.Label
        Me._lblPoList_1 = New System.Windows.Forms.Label
        Me._lblPoList_0 = New System.Windows.Forms.Label
        Me.CbxPoList = New Microsoft.VisualBasic.Compatibility.VB6.CheckBoxArray(Me.components)
        Me.cmdPoListExe = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.cmdPoListRef = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.lblPoList = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.optChoice = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
        Me.txtPoList = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        CType(Me.CbxPoList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdPoListExe, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdPoListRef, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblPoList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.optChoice, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtPoList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        ' _optChoice_0
        '
        Me._optChoice_0.BackColor = System.Drawing.SystemColors.Control
        Me._optChoice_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._optChoice_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optChoice.SetIndex(Me._optChoice_0, CType(0, Short))
        Me._optChoice_0.Location = New System.Drawing.Point(16, 58)
        Me._optChoice_0.Name = "_optChoice_0"
        Me._optChoice_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optChoice_0.Size = New System.Drawing.Size(105, 17)
        Me._optChoice_0.TabIndex = 12
        Me._optChoice_0.TabStop = True
        Me._optChoice_0.Text = "全て検索する"
        Me._optChoice_0.UseVisualStyleBackColor = False
        '
        'cmbWeek
        '
        Me.cmbWeek.BackColor = System.Drawing.SystemColors.Window
        Me.cmbWeek.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbWeek.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbWeek.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbWeek.Location = New System.Drawing.Point(176, 56)
        Me.cmbWeek.Name = "cmbWeek"
        Me.cmbWeek.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbWeek.Size = New System.Drawing.Size(41, 20)
        Me.cmbWeek.TabIndex = 14
        '
        'cmdCopy
        '
        Me.cmdCopy.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCopy.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCopy.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCopy.Location = New System.Drawing.Point(496, 440)
        Me.cmdCopy.Name = "cmdCopy"
        Me.cmdCopy.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCopy.Size = New System.Drawing.Size(81, 33)
        Me.cmdCopy.TabIndex = 1
        Me.cmdCopy.Text = "コピー"
        Me.cmdCopy.UseVisualStyleBackColor = False
        '
        'txtPickList
        '
        Me.txtPickList.AcceptsReturn = True
        Me.txtPickList.BackColor = System.Drawing.SystemColors.Window
        Me.txtPickList.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPickList.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPickList.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPickList.Location = New System.Drawing.Point(8, 80)
        Me.txtPickList.MaxLength = 0
        Me.txtPickList.Multiline = True
        Me.txtPickList.Name = "txtPickList"
        Me.txtPickList.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtPickList.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtPickList.Size = New System.Drawing.Size(665, 345)
        Me.txtPickList.TabIndex = 3
        Me.txtPickList.WordWrap = False
        '
        ' _CbxPoList_1
        '
        Me._CbxPoList_1.BackColor = System.Drawing.SystemColors.Control
        Me._CbxPoList_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._CbxPoList_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CbxPoList.SetIndex(Me._CbxPoList_1, CType(1, Short))
        Me._CbxPoList_1.Location = New System.Drawing.Point(157, 32)
        Me._CbxPoList_1.Name = "_CbxPoList_1"
        Me._CbxPoList_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._CbxPoList_1.Size = New System.Drawing.Size(17, 17)
        Me._CbxPoList_1.TabIndex = 8
        Me._CbxPoList_1.Text = "Check1"
        Me._CbxPoList_1.UseVisualStyleBackColor = False
        '
        ' _txtPoList_1
        '
        Me._txtPoList_1.AcceptsReturn = True
        Me._txtPoList_1.AllowDrop = True
        Me._txtPoList_1.BackColor = System.Drawing.SystemColors.Window
        Me._txtPoList_1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtPoList_1.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._txtPoList_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPoList.SetIndex(Me._txtPoList_1, CType(1, Short))
        Me._txtPoList_1.Location = New System.Drawing.Point(176, 32)
        Me._txtPoList_1.MaxLength = 0
        Me._txtPoList_1.Name = "_txtPoList_1"
        Me._txtPoList_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtPoList_1.Size = New System.Drawing.Size(393, 19)
        Me._txtPoList_1.TabIndex = 9
        '
        ' _cmdPoListRef_1
        '
        Me._cmdPoListRef_1.BackColor = System.Drawing.SystemColors.Control
        Me._cmdPoListRef_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdPoListRef_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPoListRef.SetIndex(Me._cmdPoListRef_1, CType(1, Short))
        Me._cmdPoListRef_1.Location = New System.Drawing.Point(576, 32)
        Me._cmdPoListRef_1.Name = "_cmdPoListRef_1"
        Me._cmdPoListRef_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdPoListRef_1.Size = New System.Drawing.Size(49, 19)
        Me._cmdPoListRef_1.TabIndex = 10
        Me._cmdPoListRef_1.Text = "参照"
        Me._cmdPoListRef_1.UseVisualStyleBackColor = False
        '
        ' _cmdPoListExe_1
        '
        Me._cmdPoListExe_1.BackColor = System.Drawing.SystemColors.Control
        Me._cmdPoListExe_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdPoListExe_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPoListExe.SetIndex(Me._cmdPoListExe_1, CType(1, Short))
        Me._cmdPoListExe_1.Location = New System.Drawing.Point(624, 32)
        Me._cmdPoListExe_1.Name = "_cmdPoListExe_1"
        Me._cmdPoListExe_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdPoListExe_1.Size = New System.Drawing.Size(49, 19)
        Me._cmdPoListExe_1.TabIndex = 11
        Me._cmdPoListExe_1.Text = "表示"
        Me._cmdPoListExe_1.UseVisualStyleBackColor = False
        '
        ' _CbxPoList_0
        '
        Me._CbxPoList_0.BackColor = System.Drawing.SystemColors.Control
        Me._CbxPoList_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._CbxPoList_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CbxPoList.SetIndex(Me._CbxPoList_0, CType(0, Short))
        Me._CbxPoList_0.Location = New System.Drawing.Point(157, 8)
        Me._CbxPoList_0.Name = "_CbxPoList_0"
        Me._CbxPoList_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._CbxPoList_0.Size = New System.Drawing.Size(17, 17)
        Me._CbxPoList_0.TabIndex = 4
        Me._CbxPoList_0.Text = "Check1"
        Me._CbxPoList_0.UseVisualStyleBackColor = False
        '
        'cmdQuit
        '
        Me.cmdQuit.BackColor = System.Drawing.SystemColors.Control
        Me.cmdQuit.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdQuit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdQuit.Location = New System.Drawing.Point(592, 440)
        Me.cmdQuit.Name = "cmdQuit"
        Me.cmdQuit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdQuit.Size = New System.Drawing.Size(81, 33)
        Me.cmdQuit.TabIndex = 2
        Me.cmdQuit.Text = "終了"
        Me.cmdQuit.UseVisualStyleBackColor = False
        '
        'dlgPoListOpen
        '
        Me.dlgPoListOpen.Filter = "テキストファイル(*.txt)|*.txt"
        '
        'cmdPickUp
        '
        Me.cmdPickUp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPickUp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdPickUp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPickUp.Location = New System.Drawing.Point(400, 440)
        Me.cmdPickUp.Name = "cmdPickUp"
        Me.cmdPickUp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdPickUp.Size = New System.Drawing.Size(81, 33)
        Me.cmdPickUp.TabIndex = 0
        Me.cmdPickUp.Text = "検索"
        Me.cmdPickUp.UseVisualStyleBackColor = False
        '
        ' _cmdPoListExe_0
        '
        Me._cmdPoListExe_0.BackColor = System.Drawing.SystemColors.Control
        Me._cmdPoListExe_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdPoListExe_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPoListExe.SetIndex(Me._cmdPoListExe_0, CType(0, Short))
        Me._cmdPoListExe_0.Location = New System.Drawing.Point(624, 8)
        Me._cmdPoListExe_0.Name = "_cmdPoListExe_0"
        Me._cmdPoListExe_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdPoListExe_0.Size = New System.Drawing.Size(49, 19)
        Me._cmdPoListExe_0.TabIndex = 7
        Me._cmdPoListExe_0.Text = "表示"
        Me._cmdPoListExe_0.UseVisualStyleBackColor = False
        '
        ' _cmdPoListRef_0
        '
        Me._cmdPoListRef_0.BackColor = System.Drawing.SystemColors.Control
        Me._cmdPoListRef_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdPoListRef_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPoListRef.SetIndex(Me._cmdPoListRef_0, CType(0, Short))
        Me._cmdPoListRef_0.Location = New System.Drawing.Point(576, 8)
        Me._cmdPoListRef_0.Name = "_cmdPoListRef_0"
        Me._cmdPoListRef_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdPoListRef_0.Size = New System.Drawing.Size(49, 19)
        Me._cmdPoListRef_0.TabIndex = 6
        Me._cmdPoListRef_0.Text = "参照"
        Me._cmdPoListRef_0.UseVisualStyleBackColor = False
        '
        ' _txtPoList_0
        '
        Me._txtPoList_0.AcceptsReturn = True
        Me._txtPoList_0.AllowDrop = True
        Me._txtPoList_0.BackColor = System.Drawing.SystemColors.Window
        Me._txtPoList_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtPoList_0.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._txtPoList_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPoList.SetIndex(Me._txtPoList_0, CType(0, Short))
        Me._txtPoList_0.Location = New System.Drawing.Point(176, 8)
        Me._txtPoList_0.MaxLength = 0
        Me._txtPoList_0.Name = "_txtPoList_0"
        Me._txtPoList_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtPoList_0.Size = New System.Drawing.Size(393, 19)
        Me._txtPoList_0.TabIndex = 5
        '
        'WebBrowser1
        '
        Me.WebBrowser1.Location = New System.Drawing.Point(24, 96)
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.Size = New System.Drawing.Size(65, 25)
        Me.WebBrowser1.TabIndex = 19
        '
        ' _optChoice_1
        '
        Me._optChoice_1.BackColor = System.Drawing.SystemColors.Control
        Me._optChoice_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._optChoice_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optChoice.SetIndex(Me._optChoice_1, CType(1, Short))
        Me._optChoice_1.Location = New System.Drawing.Point(128, 58)
        Me._optChoice_1.Name = "_optChoice_1"
        Me._optChoice_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optChoice_1.Size = New System.Drawing.Size(193, 17)
        Me._optChoice_1.TabIndex = 13
        Me._optChoice_1.TabStop = True
        Me._optChoice_1.Text = "過去　　　　　　 日分を検索する"
        Me._optChoice_1.UseVisualStyleBackColor = False
        '
        'lblState
        '
        Me.lblState.BackColor = System.Drawing.SystemColors.Control
        Me.lblState.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblState.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblState.Location = New System.Drawing.Point(16, 449)
        Me.lblState.Name = "lblState"
        Me.lblState.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblState.Size = New System.Drawing.Size(57, 17)
        Me.lblState.TabIndex = 18
        '
        'lblResult
        '
        Me.lblResult.BackColor = System.Drawing.SystemColors.Control
        Me.lblResult.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblResult.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblResult.Location = New System.Drawing.Point(80, 444)
        Me.lblResult.Name = "lblResult"
        Me.lblResult.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblResult.Size = New System.Drawing.Size(305, 25)
        Me.lblResult.TabIndex = 17
        '
        ' _lblPoList_1
        '
        Me._lblPoList_1.BackColor = System.Drawing.SystemColors.Control
        Me._lblPoList_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPoList_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPoList.SetIndex(Me._lblPoList_1, CType(1, Short))
        Me._lblPoList_1.Location = New System.Drawing.Point(8, 35)
        Me._lblPoList_1.Name = "_lblPoList_1"
        Me._lblPoList_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPoList_1.Size = New System.Drawing.Size(145, 17)
        Me._lblPoList_1.TabIndex = 16
        Me._lblPoList_1.Text = "PO馬一覧テキストの場所 B "
        Me._lblPoList_1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        ' _lblPoList_0
        '
        Me._lblPoList_0.BackColor = System.Drawing.SystemColors.Control
        Me._lblPoList_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblPoList_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPoList.SetIndex(Me._lblPoList_0, CType(0, Short))
        Me._lblPoList_0.Location = New System.Drawing.Point(8, 11)
        Me._lblPoList_0.Name = "_lblPoList_0"
        Me._lblPoList_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblPoList_0.Size = New System.Drawing.Size(145, 17)
        Me._lblPoList_0.TabIndex = 15
        Me._lblPoList_0.Text = "PO馬一覧テキストの場所 A "
        Me._lblPoList_0.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(681, 481)
        Me.Controls.Add(Me._optChoice_0)
        Me.Controls.Add(Me.cmbWeek)
        Me.Controls.Add(Me.cmdCopy)
        Me.Controls.Add(Me.txtPickList)
        Me.Controls.Add(Me._CbxPoList_1)
        Me.Controls.Add(Me._txtPoList_1)
        Me.Controls.Add(Me._cmdPoListRef_1)
        Me.Controls.Add(Me._cmdPoListExe_1)
        Me.Controls.Add(Me._CbxPoList_0)
        Me.Controls.Add(Me.cmdQuit)
        Me.Controls.Add(Me.cmdPickUp)
        Me.Controls.Add(Me._cmdPoListExe_0)
        Me.Controls.Add(Me._cmdPoListRef_0)
        Me.Controls.Add(Me._txtPoList_0)
        Me.Controls.Add(Me.WebBrowser1)
        Me.Controls.Add(Me._optChoice_1)
        Me.Controls.Add(Me.lblState)
        Me.Controls.Add(Me.lblResult)
        Me.Controls.Add(Me._lblPoList_1)
        Me.Controls.Add(Me._lblPoList_0)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Name = "frmMain"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Erase Pick Up Version 3.01"
        CType(Me.CbxPoList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdPoListExe, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdPoListRef, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblPoList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.optChoice, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtPoList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
