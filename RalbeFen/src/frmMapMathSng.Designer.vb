<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMapMathSng
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMapMathSng))
        Me.btnAddRasAsObj = New System.Windows.Forms.Button()
        Me.btnSelectCase = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cmbRasterDataVal = New System.Windows.Forms.ComboBox()
        Me.btnAddDataRasVar = New System.Windows.Forms.Button()
        Me.btnAddDrawVar = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmbDBColumn = New System.Windows.Forms.ComboBox()
        Me.cmbDrawings = New System.Windows.Forms.ComboBox()
        Me.btnIfThenElse = New System.Windows.Forms.Button()
        Me.btnIfThen = New System.Windows.Forms.Button()
        Me.ContextMenuClip = New System.Windows.Forms.ContextMenu()
        Me.mnuUndo = New System.Windows.Forms.MenuItem()
        Me.mnuCut = New System.Windows.Forms.MenuItem()
        Me.mnuCopy = New System.Windows.Forms.MenuItem()
        Me.mnuPaste = New System.Windows.Forms.MenuItem()
        Me.mnuSelectAll = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.MenuItem3 = New System.Windows.Forms.MenuItem()
        Me.btnNoData = New System.Windows.Forms.Button()
        Me.btnET = New System.Windows.Forms.Button()
        Me.cmbDataRasters = New System.Windows.Forms.ComboBox()
        Me.btnOut = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnGTET = New System.Windows.Forms.Button()
        Me.SyntaxEdit1 = New QWhale.Editor.SyntaxEdit(Me.components)
        Me.VbParser1 = New QWhale.Syntax.Parsers.VbParser()
        Me.btnLTET = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btnDNE = New System.Windows.Forms.Button()
        Me.btnGT = New System.Windows.Forms.Button()
        Me.btnLT = New System.Windows.Forms.Button()
        Me.btnDivide = New System.Windows.Forms.Button()
        Me.btnMult = New System.Windows.Forms.Button()
        Me.lbErrors = New System.Windows.Forms.ListBox()
        Me.btnMinus = New System.Windows.Forms.Button()
        Me.btnPlus = New System.Windows.Forms.Button()
        Me.btnInField = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.cmbResolution = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.cmbColorTab = New System.Windows.Forms.ComboBox()
        Me.btnSetVar = New System.Windows.Forms.Button()
        Me.ButtonSaveQuickMath = New System.Windows.Forms.Button()
        Me.txtNewVar = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.btnCompile = New System.Windows.Forms.Button()
        Me.btnRun = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.cmbMasterLayer = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.tsbNewScript = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbOpenScript = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbSaveScript = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonSaveExisting = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButtonSearchAndReplace = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonPrint = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.tsbRecentScripts = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripButtonClearList = New System.Windows.Forms.ToolStripButton()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnAddRasAsObj
        '
        Me.btnAddRasAsObj.Location = New System.Drawing.Point(624, 29)
        Me.btnAddRasAsObj.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnAddRasAsObj.Name = "btnAddRasAsObj"
        Me.btnAddRasAsObj.Size = New System.Drawing.Size(88, 58)
        Me.btnAddRasAsObj.TabIndex = 16
        Me.btnAddRasAsObj.Text = "Add as Layer"
        Me.ToolTip1.SetToolTip(Me.btnAddRasAsObj, resources.GetString("btnAddRasAsObj.ToolTip"))
        '
        'btnSelectCase
        '
        Me.btnSelectCase.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSelectCase.Location = New System.Drawing.Point(162, 237)
        Me.btnSelectCase.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnSelectCase.Name = "btnSelectCase"
        Me.btnSelectCase.Size = New System.Drawing.Size(72, 62)
        Me.btnSelectCase.TabIndex = 15
        Me.btnSelectCase.Text = "Select Case"
        Me.ToolTip1.SetToolTip(Me.btnSelectCase, "Insert Select Case Block")
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(386, 26)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(126, 25)
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "Attribute"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmbRasterDataVal
        '
        Me.cmbRasterDataVal.Items.AddRange(New Object() {"Value", "Min", "Max", "Mean", "StandardDev"})
        Me.cmbRasterDataVal.Location = New System.Drawing.Point(390, 55)
        Me.cmbRasterDataVal.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmbRasterDataVal.Name = "cmbRasterDataVal"
        Me.cmbRasterDataVal.Size = New System.Drawing.Size(124, 28)
        Me.cmbRasterDataVal.TabIndex = 11
        '
        'btnAddDataRasVar
        '
        Me.btnAddDataRasVar.Location = New System.Drawing.Point(525, 29)
        Me.btnAddDataRasVar.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnAddDataRasVar.Name = "btnAddDataRasVar"
        Me.btnAddDataRasVar.Size = New System.Drawing.Size(89, 58)
        Me.btnAddDataRasVar.TabIndex = 9
        Me.btnAddDataRasVar.Text = "Add as a Value"
        Me.ToolTip1.SetToolTip(Me.btnAddDataRasVar, resources.GetString("btnAddDataRasVar.ToolTip"))
        '
        'btnAddDrawVar
        '
        Me.btnAddDrawVar.Location = New System.Drawing.Point(586, 195)
        Me.btnAddDrawVar.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnAddDrawVar.Name = "btnAddDrawVar"
        Me.btnAddDrawVar.Size = New System.Drawing.Size(104, 34)
        Me.btnAddDrawVar.TabIndex = 8
        Me.btnAddDrawVar.Text = "Add"
        Me.btnAddDrawVar.Visible = False
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(394, 172)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(126, 18)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "DB Column"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Label3.Visible = False
        '
        'cmbDBColumn
        '
        Me.cmbDBColumn.Location = New System.Drawing.Point(394, 195)
        Me.cmbDBColumn.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmbDBColumn.Name = "cmbDBColumn"
        Me.cmbDBColumn.Size = New System.Drawing.Size(124, 28)
        Me.cmbDBColumn.TabIndex = 4
        Me.cmbDBColumn.Visible = False
        '
        'cmbDrawings
        '
        Me.cmbDrawings.Location = New System.Drawing.Point(16, 195)
        Me.cmbDrawings.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmbDrawings.Name = "cmbDrawings"
        Me.cmbDrawings.Size = New System.Drawing.Size(342, 28)
        Me.cmbDrawings.TabIndex = 2
        Me.cmbDrawings.Visible = False
        '
        'btnIfThenElse
        '
        Me.btnIfThenElse.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnIfThenElse.Location = New System.Drawing.Point(84, 237)
        Me.btnIfThenElse.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnIfThenElse.Name = "btnIfThenElse"
        Me.btnIfThenElse.Size = New System.Drawing.Size(72, 62)
        Me.btnIfThenElse.TabIndex = 14
        Me.btnIfThenElse.Text = "If Then Else"
        Me.ToolTip1.SetToolTip(Me.btnIfThenElse, "Insert If Then Else Block")
        '
        'btnIfThen
        '
        Me.btnIfThen.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnIfThen.Location = New System.Drawing.Point(6, 237)
        Me.btnIfThen.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnIfThen.Name = "btnIfThen"
        Me.btnIfThen.Size = New System.Drawing.Size(72, 62)
        Me.btnIfThen.TabIndex = 13
        Me.btnIfThen.Text = "If Then"
        Me.ToolTip1.SetToolTip(Me.btnIfThen, "Insert If Then Block")
        '
        'ContextMenuClip
        '
        Me.ContextMenuClip.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuUndo, Me.mnuCut, Me.mnuCopy, Me.mnuPaste, Me.mnuSelectAll, Me.MenuItem2, Me.MenuItem3})
        '
        'mnuUndo
        '
        Me.mnuUndo.Index = 0
        Me.mnuUndo.Text = "Undo"
        '
        'mnuCut
        '
        Me.mnuCut.Index = 1
        Me.mnuCut.Text = "Cut"
        '
        'mnuCopy
        '
        Me.mnuCopy.Index = 2
        Me.mnuCopy.Text = "Copy"
        '
        'mnuPaste
        '
        Me.mnuPaste.Index = 3
        Me.mnuPaste.Text = "Paste"
        '
        'mnuSelectAll
        '
        Me.mnuSelectAll.Index = 4
        Me.mnuSelectAll.Text = "Select All"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 5
        Me.MenuItem2.Text = "Open File"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 6
        Me.MenuItem3.Text = "Save File"
        '
        'btnNoData
        '
        Me.btnNoData.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNoData.Location = New System.Drawing.Point(240, 168)
        Me.btnNoData.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnNoData.Name = "btnNoData"
        Me.btnNoData.Size = New System.Drawing.Size(72, 62)
        Me.btnNoData.TabIndex = 12
        Me.btnNoData.Text = "Null Value"
        Me.ToolTip1.SetToolTip(Me.btnNoData, "Insert Null Value Variable")
        '
        'btnET
        '
        Me.btnET.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnET.Location = New System.Drawing.Point(84, 168)
        Me.btnET.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnET.Name = "btnET"
        Me.btnET.Size = New System.Drawing.Size(72, 62)
        Me.btnET.TabIndex = 10
        Me.btnET.Text = "="
        '
        'cmbDataRasters
        '
        Me.cmbDataRasters.Location = New System.Drawing.Point(12, 55)
        Me.cmbDataRasters.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmbDataRasters.Name = "cmbDataRasters"
        Me.cmbDataRasters.Size = New System.Drawing.Size(338, 28)
        Me.cmbDataRasters.TabIndex = 0
        '
        'btnOut
        '
        Me.btnOut.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOut.Location = New System.Drawing.Point(162, 168)
        Me.btnOut.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnOut.Name = "btnOut"
        Me.btnOut.Size = New System.Drawing.Size(72, 62)
        Me.btnOut.TabIndex = 11
        Me.btnOut.Text = "Return"
        Me.ToolTip1.SetToolTip(Me.btnOut, "Insert Return Statement")
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 29)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(340, 22)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Surfaces"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnGTET
        '
        Me.btnGTET.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnGTET.Location = New System.Drawing.Point(162, 95)
        Me.btnGTET.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnGTET.Name = "btnGTET"
        Me.btnGTET.Size = New System.Drawing.Size(72, 62)
        Me.btnGTET.TabIndex = 8
        Me.btnGTET.Text = ">="
        Me.ToolTip1.SetToolTip(Me.btnGTET, "Greater Than or Equal To")
        '
        'SyntaxEdit1
        '
        Me.SyntaxEdit1.AutoCorrection = True
        Me.SyntaxEdit1.BackColor = System.Drawing.SystemColors.Window
        Me.SyntaxEdit1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SyntaxEdit1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SyntaxEdit1.EditMargin.ShowHints = True
        Me.SyntaxEdit1.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SyntaxEdit1.Gutter.Options = CType(9, QWhale.Editor.GutterOptions)
        Me.SyntaxEdit1.IndentOptions = CType(11, QWhale.Editor.TextSource.IndentOptions)
        Me.SyntaxEdit1.KeepCaretOnLostFocus = True
        Me.SyntaxEdit1.Lexer = Me.VbParser1
        Me.SyntaxEdit1.Location = New System.Drawing.Point(0, 58)
        Me.SyntaxEdit1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.SyntaxEdit1.Name = "SyntaxEdit1"
        Me.SyntaxEdit1.Outlining.AllowOutlining = True
        Me.SyntaxEdit1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SyntaxEdit1.Size = New System.Drawing.Size(1060, 294)
        Me.SyntaxEdit1.TabIndex = 17
        Me.SyntaxEdit1.Text = ""
        '
        'VbParser1
        '
        Me.VbParser1.DefaultState = 0
        Me.VbParser1.Options = CType(1023, QWhale.Syntax.SyntaxOptions)
        Me.VbParser1.XmlScheme = resources.GetString("VbParser1.XmlScheme")
        '
        'btnLTET
        '
        Me.btnLTET.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLTET.Location = New System.Drawing.Point(240, 95)
        Me.btnLTET.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnLTET.Name = "btnLTET"
        Me.btnLTET.Size = New System.Drawing.Size(72, 62)
        Me.btnLTET.TabIndex = 7
        Me.btnLTET.Text = "<="
        Me.ToolTip1.SetToolTip(Me.btnLTET, "Less Than of Equal To")
        '
        'Label5
        '
        Me.Label5.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(0, 352)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(1060, 20)
        Me.Label5.TabIndex = 16
        Me.Label5.Text = "Script Errors"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label4
        '
        Me.Label4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(0, 33)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(1060, 25)
        Me.Label4.TabIndex = 15
        Me.Label4.Text = "Code Window"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'btnDNE
        '
        Me.btnDNE.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDNE.Location = New System.Drawing.Point(6, 168)
        Me.btnDNE.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnDNE.Name = "btnDNE"
        Me.btnDNE.Size = New System.Drawing.Size(72, 62)
        Me.btnDNE.TabIndex = 6
        Me.btnDNE.Text = "<>"
        Me.ToolTip1.SetToolTip(Me.btnDNE, "Does Not Equal Sign")
        '
        'btnGT
        '
        Me.btnGT.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnGT.Location = New System.Drawing.Point(6, 95)
        Me.btnGT.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnGT.Name = "btnGT"
        Me.btnGT.Size = New System.Drawing.Size(72, 62)
        Me.btnGT.TabIndex = 5
        Me.btnGT.Tag = ">"
        Me.btnGT.Text = ">"
        Me.ToolTip1.SetToolTip(Me.btnGT, "Greater Than")
        '
        'btnLT
        '
        Me.btnLT.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLT.Location = New System.Drawing.Point(84, 95)
        Me.btnLT.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnLT.Name = "btnLT"
        Me.btnLT.Size = New System.Drawing.Size(72, 62)
        Me.btnLT.TabIndex = 4
        Me.btnLT.Text = "<"
        Me.ToolTip1.SetToolTip(Me.btnLT, "Less Than")
        '
        'btnDivide
        '
        Me.btnDivide.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDivide.Location = New System.Drawing.Point(162, 25)
        Me.btnDivide.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnDivide.Name = "btnDivide"
        Me.btnDivide.Size = New System.Drawing.Size(72, 62)
        Me.btnDivide.TabIndex = 3
        Me.btnDivide.Text = "/"
        Me.ToolTip1.SetToolTip(Me.btnDivide, "Divide")
        '
        'btnMult
        '
        Me.btnMult.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnMult.Location = New System.Drawing.Point(240, 25)
        Me.btnMult.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnMult.Name = "btnMult"
        Me.btnMult.Size = New System.Drawing.Size(72, 62)
        Me.btnMult.TabIndex = 2
        Me.btnMult.Text = "x"
        Me.ToolTip1.SetToolTip(Me.btnMult, "Multiply")
        '
        'lbErrors
        '
        Me.lbErrors.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lbErrors.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbErrors.ForeColor = System.Drawing.Color.Red
        Me.lbErrors.HorizontalScrollbar = True
        Me.lbErrors.ItemHeight = 20
        Me.lbErrors.Location = New System.Drawing.Point(0, 372)
        Me.lbErrors.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.lbErrors.Name = "lbErrors"
        Me.lbErrors.Size = New System.Drawing.Size(1060, 144)
        Me.lbErrors.TabIndex = 18
        '
        'btnMinus
        '
        Me.btnMinus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnMinus.Location = New System.Drawing.Point(84, 25)
        Me.btnMinus.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnMinus.Name = "btnMinus"
        Me.btnMinus.Size = New System.Drawing.Size(72, 62)
        Me.btnMinus.TabIndex = 1
        Me.btnMinus.Text = "-"
        Me.ToolTip1.SetToolTip(Me.btnMinus, "Subtract")
        '
        'btnPlus
        '
        Me.btnPlus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnPlus.Location = New System.Drawing.Point(6, 25)
        Me.btnPlus.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnPlus.Name = "btnPlus"
        Me.btnPlus.Size = New System.Drawing.Size(72, 62)
        Me.btnPlus.TabIndex = 0
        Me.btnPlus.Text = "+"
        Me.ToolTip1.SetToolTip(Me.btnPlus, "Add")
        '
        'btnInField
        '
        Me.btnInField.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnInField.Location = New System.Drawing.Point(240, 237)
        Me.btnInField.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnInField.Name = "btnInField"
        Me.btnInField.Size = New System.Drawing.Size(72, 62)
        Me.btnInField.TabIndex = 16
        Me.btnInField.Text = "In Field"
        Me.ToolTip1.SetToolTip(Me.btnInField, "Inset Infield Block")
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Controls.Add(Me.GroupBox3)
        Me.Panel1.Controls.Add(Me.GroupBox2)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 516)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1060, 312)
        Me.Panel1.TabIndex = 14
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.cmbResolution)
        Me.Panel2.Controls.Add(Me.Label8)
        Me.Panel2.Controls.Add(Me.Label12)
        Me.Panel2.Controls.Add(Me.cmbColorTab)
        Me.Panel2.Controls.Add(Me.btnSetVar)
        Me.Panel2.Controls.Add(Me.ButtonSaveQuickMath)
        Me.Panel2.Controls.Add(Me.txtNewVar)
        Me.Panel2.Controls.Add(Me.Label6)
        Me.Panel2.Controls.Add(Me.btnCompile)
        Me.Panel2.Controls.Add(Me.btnRun)
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(324, 157)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(736, 155)
        Me.Panel2.TabIndex = 6
        '
        'cmbResolution
        '
        Me.cmbResolution.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "10", "20", "30", "40", "50"})
        Me.cmbResolution.Location = New System.Drawing.Point(162, 103)
        Me.cmbResolution.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmbResolution.Name = "cmbResolution"
        Me.cmbResolution.Size = New System.Drawing.Size(124, 28)
        Me.cmbResolution.TabIndex = 19
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(12, 104)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(142, 25)
        Me.Label8.TabIndex = 20
        Me.Label8.Text = "Output Resolution"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(266, 20)
        Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(165, 20)
        Me.Label12.TabIndex = 30
        Me.Label12.Text = "Color Table for Output"
        '
        'cmbColorTab
        '
        Me.cmbColorTab.FormattingEnabled = True
        Me.cmbColorTab.Location = New System.Drawing.Point(235, 45)
        Me.cmbColorTab.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmbColorTab.Name = "cmbColorTab"
        Me.cmbColorTab.Size = New System.Drawing.Size(260, 28)
        Me.cmbColorTab.TabIndex = 29
        '
        'btnSetVar
        '
        Me.btnSetVar.Location = New System.Drawing.Point(130, 14)
        Me.btnSetVar.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnSetVar.Name = "btnSetVar"
        Me.btnSetVar.Size = New System.Drawing.Size(84, 29)
        Me.btnSetVar.TabIndex = 19
        Me.btnSetVar.Text = "Add"
        '
        'ButtonSaveQuickMath
        '
        Me.ButtonSaveQuickMath.Location = New System.Drawing.Point(530, 101)
        Me.ButtonSaveQuickMath.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.ButtonSaveQuickMath.Name = "ButtonSaveQuickMath"
        Me.ButtonSaveQuickMath.Size = New System.Drawing.Size(182, 41)
        Me.ButtonSaveQuickMath.TabIndex = 25
        Me.ButtonSaveQuickMath.Text = "Save as Quick Math"
        Me.ButtonSaveQuickMath.UseVisualStyleBackColor = True
        '
        'txtNewVar
        '
        Me.txtNewVar.Location = New System.Drawing.Point(15, 47)
        Me.txtNewVar.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtNewVar.Name = "txtNewVar"
        Me.txtNewVar.Size = New System.Drawing.Size(199, 26)
        Me.txtNewVar.TabIndex = 18
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(13, 20)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(108, 23)
        Me.Label6.TabIndex = 17
        Me.Label6.Text = "Add Variable"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnCompile
        '
        Me.btnCompile.Location = New System.Drawing.Point(530, 16)
        Me.btnCompile.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnCompile.Name = "btnCompile"
        Me.btnCompile.Size = New System.Drawing.Size(84, 74)
        Me.btnCompile.TabIndex = 8
        Me.btnCompile.Text = "Compile Script"
        '
        'btnRun
        '
        Me.btnRun.Location = New System.Drawing.Point(628, 14)
        Me.btnRun.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnRun.Name = "btnRun"
        Me.btnRun.Size = New System.Drawing.Size(84, 74)
        Me.btnRun.TabIndex = 7
        Me.btnRun.Text = "Run Script"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, -40)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(344, 28)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Drawing Layers"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Label2.Visible = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.cmbMasterLayer)
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Controls.Add(Me.btnAddRasAsObj)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Controls.Add(Me.cmbRasterDataVal)
        Me.GroupBox3.Controls.Add(Me.btnAddDataRasVar)
        Me.GroupBox3.Controls.Add(Me.btnAddDrawVar)
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Controls.Add(Me.cmbDrawings)
        Me.GroupBox3.Controls.Add(Me.cmbDBColumn)
        Me.GroupBox3.Controls.Add(Me.cmbDataRasters)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox3.Location = New System.Drawing.Point(324, 0)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox3.Size = New System.Drawing.Size(736, 174)
        Me.GroupBox3.TabIndex = 4
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Input Layers"
        '
        'cmbMasterLayer
        '
        Me.cmbMasterLayer.Location = New System.Drawing.Point(13, 124)
        Me.cmbMasterLayer.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmbMasterLayer.Name = "cmbMasterLayer"
        Me.cmbMasterLayer.Size = New System.Drawing.Size(337, 28)
        Me.cmbMasterLayer.TabIndex = 18
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(19, 95)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(333, 22)
        Me.Label9.TabIndex = 17
        Me.Label9.Text = "Master Layer"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.btnInField)
        Me.GroupBox2.Controls.Add(Me.btnSelectCase)
        Me.GroupBox2.Controls.Add(Me.btnIfThenElse)
        Me.GroupBox2.Controls.Add(Me.btnIfThen)
        Me.GroupBox2.Controls.Add(Me.btnNoData)
        Me.GroupBox2.Controls.Add(Me.btnOut)
        Me.GroupBox2.Controls.Add(Me.btnET)
        Me.GroupBox2.Controls.Add(Me.btnGTET)
        Me.GroupBox2.Controls.Add(Me.btnLTET)
        Me.GroupBox2.Controls.Add(Me.btnDNE)
        Me.GroupBox2.Controls.Add(Me.btnGT)
        Me.GroupBox2.Controls.Add(Me.btnLT)
        Me.GroupBox2.Controls.Add(Me.btnDivide)
        Me.GroupBox2.Controls.Add(Me.btnMult)
        Me.GroupBox2.Controls.Add(Me.btnMinus)
        Me.GroupBox2.Controls.Add(Me.btnPlus)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Left
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox2.Size = New System.Drawing.Size(324, 312)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Operators"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbNewScript, Me.ToolStripSeparator2, Me.tsbOpenScript, Me.ToolStripSeparator3, Me.tsbSaveScript, Me.ToolStripButtonSaveExisting, Me.ToolStripSeparator1, Me.ToolStripButtonSearchAndReplace, Me.ToolStripButtonPrint, Me.ToolStripLabel1, Me.tsbRecentScripts, Me.ToolStripButtonClearList})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Padding = New System.Windows.Forms.Padding(0, 0, 2, 0)
        Me.ToolStrip1.Size = New System.Drawing.Size(1060, 33)
        Me.ToolStrip1.TabIndex = 19
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'tsbNewScript
        '
        Me.tsbNewScript.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbNewScript.Image = My.Resources.Resources.NewFile
        Me.tsbNewScript.ImageTransparentColor = System.Drawing.Color.Silver
        Me.tsbNewScript.Name = "tsbNewScript"
        Me.tsbNewScript.Size = New System.Drawing.Size(28, 30)
        Me.tsbNewScript.Text = "tsbNewScript"
        Me.tsbNewScript.ToolTipText = "Create New Script"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 33)
        '
        'tsbOpenScript
        '
        Me.tsbOpenScript.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbOpenScript.Image = My.Resources.Resources.FOLDER03
        Me.tsbOpenScript.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbOpenScript.Name = "tsbOpenScript"
        Me.tsbOpenScript.Size = New System.Drawing.Size(28, 30)
        Me.tsbOpenScript.Text = "tsbOpenScript"
        Me.tsbOpenScript.ToolTipText = "Open Existing Script"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 33)
        '
        'tsbSaveScript
        '
        Me.tsbSaveScript.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbSaveScript.Image = My.Resources.Resources.DISK061
        Me.tsbSaveScript.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbSaveScript.Name = "tsbSaveScript"
        Me.tsbSaveScript.Size = New System.Drawing.Size(28, 30)
        Me.tsbSaveScript.Text = "tsbSaveScript"
        Me.tsbSaveScript.ToolTipText = "Save As"
        '
        'ToolStripButtonSaveExisting
        '
        Me.ToolStripButtonSaveExisting.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonSaveExisting.Image = My.Resources.Resources.DISK06
        Me.ToolStripButtonSaveExisting.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonSaveExisting.Name = "ToolStripButtonSaveExisting"
        Me.ToolStripButtonSaveExisting.Size = New System.Drawing.Size(28, 30)
        Me.ToolStripButtonSaveExisting.ToolTipText = "Save"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 33)
        '
        'ToolStripButtonSearchAndReplace
        '
        Me.ToolStripButtonSearchAndReplace.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonSearchAndReplace.Image = My.Resources.Resources.SearchNReplace
        Me.ToolStripButtonSearchAndReplace.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonSearchAndReplace.Name = "ToolStripButtonSearchAndReplace"
        Me.ToolStripButtonSearchAndReplace.Size = New System.Drawing.Size(28, 30)
        Me.ToolStripButtonSearchAndReplace.ToolTipText = "Search And Replace"
        '
        'ToolStripButtonPrint
        '
        Me.ToolStripButtonPrint.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonPrint.Image = My.Resources.Resources.Printer
        Me.ToolStripButtonPrint.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonPrint.Name = "ToolStripButtonPrint"
        Me.ToolStripButtonPrint.Size = New System.Drawing.Size(28, 30)
        Me.ToolStripButtonPrint.Text = "Print Script"
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.AutoSize = False
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(130, 28)
        Me.ToolStripLabel1.Text = "Recent Scripts"
        Me.ToolStripLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tsbRecentScripts
        '
        Me.tsbRecentScripts.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.tsbRecentScripts.MaxDropDownItems = 50
        Me.tsbRecentScripts.Name = "tsbRecentScripts"
        Me.tsbRecentScripts.Size = New System.Drawing.Size(360, 33)
        '
        'ToolStripButtonClearList
        '
        Me.ToolStripButtonClearList.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonClearList.Image = My.Resources.Resources.RedX
        Me.ToolStripButtonClearList.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonClearList.Name = "ToolStripButtonClearList"
        Me.ToolStripButtonClearList.Size = New System.Drawing.Size(28, 30)
        Me.ToolStripButtonClearList.Text = "Clear List"
        '
        'frmMapMathSng
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1060, 828)
        Me.Controls.Add(Me.SyntaxEdit1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.lbErrors)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "frmMapMathSng"
        Me.Text = "Map Math"
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnAddRasAsObj As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents btnSelectCase As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cmbRasterDataVal As System.Windows.Forms.ComboBox
    Friend WithEvents btnAddDataRasVar As System.Windows.Forms.Button
    Friend WithEvents btnAddDrawVar As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmbDBColumn As System.Windows.Forms.ComboBox
    Friend WithEvents cmbDrawings As System.Windows.Forms.ComboBox
    Friend WithEvents btnIfThenElse As System.Windows.Forms.Button
    Friend WithEvents btnIfThen As System.Windows.Forms.Button
    Friend WithEvents ContextMenuClip As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuUndo As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCut As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCopy As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPaste As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSelectAll As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents btnNoData As System.Windows.Forms.Button
    Friend WithEvents btnET As System.Windows.Forms.Button
    Friend WithEvents cmbDataRasters As System.Windows.Forms.ComboBox
    Friend WithEvents btnOut As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnGTET As System.Windows.Forms.Button
    Friend WithEvents SyntaxEdit1 As QWhale.Editor.SyntaxEdit
    Friend WithEvents VbParser1 As QWhale.Syntax.Parsers.VbParser
    Friend WithEvents btnLTET As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnDNE As System.Windows.Forms.Button
    Friend WithEvents btnGT As System.Windows.Forms.Button
    Friend WithEvents btnLT As System.Windows.Forms.Button
    Friend WithEvents btnDivide As System.Windows.Forms.Button
    Friend WithEvents btnMult As System.Windows.Forms.Button
    Friend WithEvents lbErrors As System.Windows.Forms.ListBox
    Friend WithEvents btnMinus As System.Windows.Forms.Button
    Friend WithEvents btnPlus As System.Windows.Forms.Button
    Friend WithEvents btnInField As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents btnCompile As System.Windows.Forms.Button
    Friend WithEvents btnRun As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents btnSetVar As System.Windows.Forms.Button
    Friend WithEvents txtNewVar As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cmbResolution As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cmbMasterLayer As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbOpenScript As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbSaveScript As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tsbRecentScripts As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents tsbNewScript As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonClearList As System.Windows.Forms.ToolStripButton
    Friend WithEvents ButtonSaveQuickMath As System.Windows.Forms.Button
    Friend WithEvents ToolStripButtonSaveExisting As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonSearchAndReplace As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonPrint As System.Windows.Forms.ToolStripButton
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents cmbColorTab As System.Windows.Forms.ComboBox
End Class
