Imports Excel = Microsoft.Office.Interop.Excel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents BtnLoad As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TbxExcelPath As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents NudYear As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label2 As System.Windows.Forms.Label
    ''' <summary>
    ''' Limited to 1 to 12, starting at 1; the year is limited to 2000 to 3000, starting at 2000.
    ''' </summary>
    Friend WithEvents NudMonth As System.Windows.Forms.NumericUpDown
    Friend WithEvents BtnProcess As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    ''' <summary>
    ''' Starts hidden.
    ''' </summary>
    Friend WithEvents BtnSave As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SqlConnection1 As System.Data.SqlClient.SqlConnection
    Friend WithEvents DataSet1 As System.Data.DataSet
    ''' <summary>
    ''' The schema is set in InitializeComponent: ACC_NO is Integer, ACC_NAME_ENG keeps the default
    ''' String type, and the seven amount columns are Decimal.
    ''' </summary>
    Friend WithEvents DataTable1 As System.Data.DataTable
    Friend WithEvents DataColumn1 As System.Data.DataColumn
    Friend WithEvents DataColumn2 As System.Data.DataColumn
    Friend WithEvents DataColumn3 As System.Data.DataColumn
    Friend WithEvents DataColumn4 As System.Data.DataColumn
    Friend WithEvents DataColumn5 As System.Data.DataColumn
    Friend WithEvents DataColumn6 As System.Data.DataColumn
    Friend WithEvents DataColumn7 As System.Data.DataColumn
    Friend WithEvents DataColumn8 As System.Data.DataColumn
    Friend WithEvents DataColumn9 As System.Data.DataColumn
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents LblServer As System.Windows.Forms.Label
    Friend WithEvents BtnProcessPL As System.Windows.Forms.Button
    Friend WithEvents BtnProcessGTB As System.Windows.Forms.Button
    Friend WithEvents BtnProcessGBS As System.Windows.Forms.Button
    Friend WithEvents BtnProcessGPL As System.Windows.Forms.Button
    Friend WithEvents LblTime As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents BtnProcessCGS As System.Windows.Forms.Button
    Friend WithEvents BtnProcessScrap As System.Windows.Forms.Button
    Friend WithEvents BtnProcessInventory As System.Windows.Forms.Button
    Friend WithEvents BtnASC As System.Windows.Forms.Button

    ''' <summary>
    ''' Field initializers run before the constructor body, so an Excel instance starts as soon as a
    ''' Form1 is created, even if no workbook is ever loaded.
    ''' </summary>
    Private exl As Excel.Application = New Excel.ApplicationClass
    ''' <summary>
    ''' A ".\" path resolves against the current working directory, not the folder holding the
    ''' executable.
    ''' </summary>
    Dim INIPATH As String = ".\CFG_MULTISERVER.INI"
    Dim FormSelectserver As New SelectServerForm

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' InitializeComponent here never assigns components, so it can be Nothing and must be
            ' checked.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.TbxExcelPath = New System.Windows.Forms.TextBox
        Me.BtnLoad = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.LblTime = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.NudYear = New System.Windows.Forms.NumericUpDown
        Me.Label2 = New System.Windows.Forms.Label
        Me.BtnProcessScrap = New System.Windows.Forms.Button
        Me.BtnProcessInventory = New System.Windows.Forms.Button
        Me.BtnProcessCGS = New System.Windows.Forms.Button
        Me.BtnProcessPL = New System.Windows.Forms.Button
        Me.BtnProcessGTB = New System.Windows.Forms.Button
        Me.BtnProcessGBS = New System.Windows.Forms.Button
        Me.BtnProcessGPL = New System.Windows.Forms.Button
        Me.BtnProcess = New System.Windows.Forms.Button
        Me.NudMonth = New System.Windows.Forms.NumericUpDown
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.BtnSave = New System.Windows.Forms.Button
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.SqlConnection1 = New System.Data.SqlClient.SqlConnection
        Me.DataSet1 = New System.Data.DataSet
        Me.DataTable1 = New System.Data.DataTable
        Me.DataColumn1 = New System.Data.DataColumn
        Me.DataColumn2 = New System.Data.DataColumn
        Me.DataColumn3 = New System.Data.DataColumn
        Me.DataColumn4 = New System.Data.DataColumn
        Me.DataColumn5 = New System.Data.DataColumn
        Me.DataColumn6 = New System.Data.DataColumn
        Me.DataColumn7 = New System.Data.DataColumn
        Me.DataColumn8 = New System.Data.DataColumn
        Me.DataColumn9 = New System.Data.DataColumn
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.LblServer = New System.Windows.Forms.Label
        Me.BtnASC = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.NudYear, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NudMonth, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        CType(Me.DataSet1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataTable1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.TbxExcelPath)
        Me.GroupBox1.Controls.Add(Me.BtnLoad)
        Me.GroupBox1.Location = New System.Drawing.Point(7, 70)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(311, 99)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Step 1 - Load"
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(6, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(185, 23)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Load Excel File"
        '
        'TbxExcelPath
        '
        Me.TbxExcelPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TbxExcelPath.Location = New System.Drawing.Point(9, 66)
        Me.TbxExcelPath.Name = "TbxExcelPath"
        Me.TbxExcelPath.Size = New System.Drawing.Size(296, 20)
        Me.TbxExcelPath.TabIndex = 1
        '
        'BtnLoad
        '
        Me.BtnLoad.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnLoad.Location = New System.Drawing.Point(197, 16)
        Me.BtnLoad.Name = "BtnLoad"
        Me.BtnLoad.Size = New System.Drawing.Size(108, 36)
        Me.BtnLoad.TabIndex = 0
        Me.BtnLoad.Text = "Load Excel File"
        Me.BtnLoad.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.LblTime)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.NudYear)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.BtnProcessScrap)
        Me.GroupBox2.Controls.Add(Me.BtnProcessInventory)
        Me.GroupBox2.Controls.Add(Me.BtnProcessCGS)
        Me.GroupBox2.Controls.Add(Me.BtnProcessPL)
        Me.GroupBox2.Controls.Add(Me.BtnProcessGTB)
        Me.GroupBox2.Controls.Add(Me.BtnProcessGBS)
        Me.GroupBox2.Controls.Add(Me.BtnProcessGPL)
        Me.GroupBox2.Controls.Add(Me.BtnProcess)
        Me.GroupBox2.Controls.Add(Me.NudMonth)
        Me.GroupBox2.Location = New System.Drawing.Point(7, 175)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(311, 240)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Step 2 - Process"
        '
        'LblTime
        '
        Me.LblTime.AutoSize = True
        Me.LblTime.Location = New System.Drawing.Point(102, 221)
        Me.LblTime.Name = "LblTime"
        Me.LblTime.Size = New System.Drawing.Size(21, 13)
        Me.LblTime.TabIndex = 4
        Me.LblTime.Text = "0 s"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(7, 220)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(89, 13)
        Me.Label7.TabIndex = 4
        Me.Label7.Text = "Processed Time :"
        '
        'Label4
        '
        Me.Label4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.Location = New System.Drawing.Point(6, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(185, 23)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Assign Month and Year"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.Label3.Location = New System.Drawing.Point(24, 73)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(37, 16)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Year"
        '
        'NudYear
        '
        Me.NudYear.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.NudYear.Location = New System.Drawing.Point(67, 71)
        Me.NudYear.Maximum = New Decimal(New Integer() {3000, 0, 0, 0})
        Me.NudYear.Minimum = New Decimal(New Integer() {2000, 0, 0, 0})
        Me.NudYear.Name = "NudYear"
        Me.NudYear.Size = New System.Drawing.Size(59, 22)
        Me.NudYear.TabIndex = 0
        Me.NudYear.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NudYear.Value = New Decimal(New Integer() {2000, 0, 0, 0})
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.Label2.Location = New System.Drawing.Point(17, 45)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(44, 16)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Month"
        '
        'BtnProcessScrap
        '
        Me.BtnProcessScrap.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnProcessScrap.Location = New System.Drawing.Point(197, 148)
        Me.BtnProcessScrap.Name = "BtnProcessScrap"
        Me.BtnProcessScrap.Size = New System.Drawing.Size(108, 23)
        Me.BtnProcessScrap.TabIndex = 0
        Me.BtnProcessScrap.Text = "Process Scrap"
        Me.BtnProcessScrap.UseVisualStyleBackColor = True
        '
        'BtnProcessInventory
        '
        Me.BtnProcessInventory.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnProcessInventory.Location = New System.Drawing.Point(197, 126)
        Me.BtnProcessInventory.Name = "BtnProcessInventory"
        Me.BtnProcessInventory.Size = New System.Drawing.Size(108, 23)
        Me.BtnProcessInventory.TabIndex = 0
        Me.BtnProcessInventory.Text = "Process Inventory"
        Me.BtnProcessInventory.UseVisualStyleBackColor = True
        '
        'BtnProcessCGS
        '
        Me.BtnProcessCGS.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnProcessCGS.Location = New System.Drawing.Point(197, 104)
        Me.BtnProcessCGS.Name = "BtnProcessCGS"
        Me.BtnProcessCGS.Size = New System.Drawing.Size(108, 23)
        Me.BtnProcessCGS.TabIndex = 0
        Me.BtnProcessCGS.Text = "Process CGS"
        Me.BtnProcessCGS.UseVisualStyleBackColor = True
        '
        'BtnProcessPL
        '
        Me.BtnProcessPL.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnProcessPL.Location = New System.Drawing.Point(197, 82)
        Me.BtnProcessPL.Name = "BtnProcessPL"
        Me.BtnProcessPL.Size = New System.Drawing.Size(108, 23)
        Me.BtnProcessPL.TabIndex = 0
        Me.BtnProcessPL.Text = "Process PL"
        Me.BtnProcessPL.UseVisualStyleBackColor = True
        '
        'BtnProcessGTB
        '
        Me.BtnProcessGTB.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnProcessGTB.Location = New System.Drawing.Point(197, 60)
        Me.BtnProcessGTB.Name = "BtnProcessGTB"
        Me.BtnProcessGTB.Size = New System.Drawing.Size(108, 23)
        Me.BtnProcessGTB.TabIndex = 0
        Me.BtnProcessGTB.Text = "Process (TB)"
        Me.BtnProcessGTB.UseVisualStyleBackColor = True
        '
        'BtnProcessGBS
        '
        Me.BtnProcessGBS.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnProcessGBS.Location = New System.Drawing.Point(197, 38)
        Me.BtnProcessGBS.Name = "BtnProcessGBS"
        Me.BtnProcessGBS.Size = New System.Drawing.Size(108, 23)
        Me.BtnProcessGBS.TabIndex = 0
        Me.BtnProcessGBS.Text = "Process (BS)"
        Me.BtnProcessGBS.UseVisualStyleBackColor = True
        '
        'BtnProcessGPL
        '
        Me.BtnProcessGPL.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnProcessGPL.Location = New System.Drawing.Point(197, 16)
        Me.BtnProcessGPL.Name = "BtnProcessGPL"
        Me.BtnProcessGPL.Size = New System.Drawing.Size(108, 23)
        Me.BtnProcessGPL.TabIndex = 0
        Me.BtnProcessGPL.Text = "Process (IS)"
        Me.BtnProcessGPL.UseVisualStyleBackColor = True
        '
        'BtnProcess
        '
        Me.BtnProcess.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnProcess.Location = New System.Drawing.Point(197, 198)
        Me.BtnProcess.Name = "BtnProcess"
        Me.BtnProcess.Size = New System.Drawing.Size(108, 36)
        Me.BtnProcess.TabIndex = 0
        Me.BtnProcess.Text = "Process All"
        Me.BtnProcess.UseVisualStyleBackColor = True
        '
        'NudMonth
        '
        Me.NudMonth.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.NudMonth.Location = New System.Drawing.Point(67, 43)
        Me.NudMonth.Maximum = New Decimal(New Integer() {12, 0, 0, 0})
        Me.NudMonth.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NudMonth.Name = "NudMonth"
        Me.NudMonth.Size = New System.Drawing.Size(59, 22)
        Me.NudMonth.TabIndex = 0
        Me.NudMonth.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NudMonth.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.BtnSave)
        Me.GroupBox3.Location = New System.Drawing.Point(4, 421)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(311, 88)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Step 3 - Save"
        '
        'Label5
        '
        Me.Label5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 16)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(290, 13)
        Me.Label5.TabIndex = 3
        Me.Label5.Text = "Please Double Check Data in Excel and then use Save As.."
        '
        'BtnSave
        '
        Me.BtnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnSave.Location = New System.Drawing.Point(197, 47)
        Me.BtnSave.Name = "BtnSave"
        Me.BtnSave.Size = New System.Drawing.Size(108, 36)
        Me.BtnSave.TabIndex = 0
        Me.BtnSave.Text = "Save"
        Me.BtnSave.UseVisualStyleBackColor = True
        Me.BtnSave.Visible = False
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        Me.OpenFileDialog1.Filter = "Excel File|*.xls"
        '
        'SqlConnection1
        '
        Me.SqlConnection1.ConnectionString = "Data Source=dbhost.example;Initial Catalog=CS_GL_CODEMAKER3"
        Me.SqlConnection1.FireInfoMessageEventOnUserErrors = False
        '
        'DataSet1
        '
        Me.DataSet1.DataSetName = "NewDataSet"
        Me.DataSet1.Tables.AddRange(New System.Data.DataTable() {Me.DataTable1})
        '
        'DataTable1
        '
        Me.DataTable1.Columns.AddRange(New System.Data.DataColumn() {Me.DataColumn1, Me.DataColumn2, Me.DataColumn3, Me.DataColumn4, Me.DataColumn5, Me.DataColumn6, Me.DataColumn7, Me.DataColumn8, Me.DataColumn9})
        Me.DataTable1.TableName = "Table1"
        '
        'DataColumn1
        '
        Me.DataColumn1.ColumnName = "ACC_NO"
        Me.DataColumn1.DataType = GetType(Integer)
        '
        'DataColumn2
        '
        Me.DataColumn2.ColumnName = "ACC_NAME_ENG"
        '
        'DataColumn3
        '
        Me.DataColumn3.ColumnName = "BEGIN_AMT"
        Me.DataColumn3.DataType = GetType(Decimal)
        '
        'DataColumn4
        '
        Me.DataColumn4.ColumnName = "CUR_DR_AMT"
        Me.DataColumn4.DataType = GetType(Decimal)
        '
        'DataColumn5
        '
        Me.DataColumn5.ColumnName = "CUR_CR_AMT"
        Me.DataColumn5.DataType = GetType(Decimal)
        '
        'DataColumn6
        '
        Me.DataColumn6.ColumnName = "IN_DR_AMT"
        Me.DataColumn6.DataType = GetType(Decimal)
        '
        'DataColumn7
        '
        Me.DataColumn7.ColumnName = "IN_CR_AMT"
        Me.DataColumn7.DataType = GetType(Decimal)
        '
        'DataColumn8
        '
        Me.DataColumn8.ColumnName = "BAL_DR_AMT"
        Me.DataColumn8.DataType = GetType(Decimal)
        '
        'DataColumn9
        '
        Me.DataColumn9.ColumnName = "BAL_CR_AMT"
        Me.DataColumn9.DataType = GetType(Decimal)
        '
        'PictureBox1
        '
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(326, 70)
        Me.PictureBox1.TabIndex = 3
        Me.PictureBox1.TabStop = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(4, 511)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(99, 13)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "Connected Server :"
        '
        'LblServer
        '
        Me.LblServer.AutoSize = True
        Me.LblServer.Location = New System.Drawing.Point(109, 511)
        Me.LblServer.Name = "LblServer"
        Me.LblServer.Size = New System.Drawing.Size(99, 13)
        Me.LblServer.TabIndex = 4
        Me.LblServer.Text = "Connected Server :"
        '
        'BtnASC
        '
        Me.BtnASC.Location = New System.Drawing.Point(7, 529)
        Me.BtnASC.Name = "BtnASC"
        Me.BtnASC.Size = New System.Drawing.Size(307, 32)
        Me.BtnASC.TabIndex = 5
        Me.BtnASC.Text = "Open CS ASC SYSTEM"
        Me.BtnASC.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Linen
        Me.ClientSize = New System.Drawing.Size(326, 565)
        Me.Controls.Add(Me.BtnASC)
        Me.Controls.Add(Me.LblServer)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "CS Financial Statment"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.NudYear, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NudMonth, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.DataSet1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataTable1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
