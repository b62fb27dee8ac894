<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FPromedios
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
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

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.dgv_promedio = New System.Windows.Forms.DataGridView()
        Me.b_generar = New System.Windows.Forms.Button()
        Me.cb_generacion = New System.Windows.Forms.ComboBox()
        Me.AlumnosCarrerasBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.EscolarDataSet = New AlumnosPromedioTop10.escolarDataSet()
        Me.AlumnosCarrerasTableAdapter = New AlumnosPromedioTop10.escolarDataSetTableAdapters.AlumnosCarrerasTableAdapter()
        Me.b_exportar = New System.Windows.Forms.Button()
        Me.lab_estado = New System.Windows.Forms.Label()
        Me.rb_todos_semestres = New System.Windows.Forms.RadioButton()
        Me.rb_1_semestre = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cb_ciclo_escolar = New System.Windows.Forms.ComboBox()
        Me.CiclosEscolaresBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.CiclosEscolaresTableAdapter = New AlumnosPromedioTop10.escolarDataSetTableAdapters.CiclosEscolaresTableAdapter()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.gbEsLicenciatura = New System.Windows.Forms.GroupBox()
        Me.rb_tecnica = New System.Windows.Forms.RadioButton()
        Me.rb_Posgrado = New System.Windows.Forms.RadioButton()
        Me.rb_Licenciatura = New System.Windows.Forms.RadioButton()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        CType(Me.dgv_promedio, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AlumnosCarrerasBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EscolarDataSet, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.CiclosEscolaresBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbEsLicenciatura.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgv_promedio
        '
        Me.dgv_promedio.AllowUserToAddRows = False
        Me.dgv_promedio.AllowUserToDeleteRows = False
        Me.dgv_promedio.AllowUserToOrderColumns = True
        Me.dgv_promedio.AllowUserToResizeColumns = False
        Me.dgv_promedio.AllowUserToResizeRows = False
        Me.dgv_promedio.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.dgv_promedio.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.DisplayedCells
        Me.dgv_promedio.BackgroundColor = System.Drawing.Color.White
        Me.dgv_promedio.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dgv_promedio.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgv_promedio.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgv_promedio.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv_promedio.Location = New System.Drawing.Point(19, 107)
        Me.dgv_promedio.Name = "dgv_promedio"
        Me.dgv_promedio.ReadOnly = True
        Me.dgv_promedio.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dgv_promedio.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_promedio.Size = New System.Drawing.Size(985, 529)
        Me.dgv_promedio.TabIndex = 0
        Me.dgv_promedio.TabStop = False
        '
        'b_generar
        '
        Me.b_generar.BackColor = System.Drawing.Color.White
        Me.b_generar.BackgroundImage = My.Resources.Resources.icono_generar
        Me.b_generar.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.b_generar.FlatAppearance.BorderColor = System.Drawing.Color.Blue
        Me.b_generar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.b_generar.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.b_generar.ForeColor = System.Drawing.Color.White
        Me.b_generar.Location = New System.Drawing.Point(865, 654)
        Me.b_generar.Name = "b_generar"
        Me.b_generar.Size = New System.Drawing.Size(45, 39)
        Me.b_generar.TabIndex = 5
        Me.ToolTip1.SetToolTip(Me.b_generar, "Generar los Promedios")
        Me.b_generar.UseVisualStyleBackColor = False
        '
        'cb_generacion
        '
        Me.cb_generacion.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cb_generacion.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cb_generacion.BackColor = System.Drawing.Color.White
        Me.cb_generacion.DataSource = Me.AlumnosCarrerasBindingSource
        Me.cb_generacion.DisplayMember = "generacion"
        Me.cb_generacion.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cb_generacion.ForeColor = System.Drawing.Color.Black
        Me.cb_generacion.FormattingEnabled = True
        Me.cb_generacion.Location = New System.Drawing.Point(69, 50)
        Me.cb_generacion.Name = "cb_generacion"
        Me.cb_generacion.Size = New System.Drawing.Size(91, 25)
        Me.cb_generacion.TabIndex = 2
        Me.cb_generacion.ValueMember = "generacion"
        Me.cb_generacion.Visible = False
        '
        'AlumnosCarrerasBindingSource
        '
        Me.AlumnosCarrerasBindingSource.DataMember = "AlumnosCarreras"
        Me.AlumnosCarrerasBindingSource.DataSource = Me.EscolarDataSet
        '
        'EscolarDataSet
        '
        Me.EscolarDataSet.DataSetName = "escolarDataSet"
        Me.EscolarDataSet.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
        '
        'AlumnosCarrerasTableAdapter
        '
        Me.AlumnosCarrerasTableAdapter.ClearBeforeFill = True
        '
        'b_exportar
        '
        Me.b_exportar.BackColor = System.Drawing.Color.White
        Me.b_exportar.BackgroundImage = My.Resources.Resources.icono_excel
        Me.b_exportar.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.b_exportar.Enabled = False
        Me.b_exportar.FlatAppearance.BorderColor = System.Drawing.Color.Green
        Me.b_exportar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.b_exportar.Font = New System.Drawing.Font("Arial", 9.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.b_exportar.ForeColor = System.Drawing.Color.White
        Me.b_exportar.Location = New System.Drawing.Point(943, 654)
        Me.b_exportar.Name = "b_exportar"
        Me.b_exportar.Size = New System.Drawing.Size(45, 39)
        Me.b_exportar.TabIndex = 6
        Me.ToolTip1.SetToolTip(Me.b_exportar, "Exportar el listado a Excel")
        Me.b_exportar.UseVisualStyleBackColor = False
        '
        'lab_estado
        '
        Me.lab_estado.BackColor = System.Drawing.Color.White
        Me.lab_estado.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_estado.Location = New System.Drawing.Point(-2, 107)
        Me.lab_estado.Name = "lab_estado"
        Me.lab_estado.Size = New System.Drawing.Size(1028, 529)
        Me.lab_estado.TabIndex = 0
        Me.lab_estado.Text = "Realizando exportación, ESPERE . . . "
        Me.lab_estado.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lab_estado.Visible = False
        '
        'rb_todos_semestres
        '
        Me.rb_todos_semestres.AutoSize = True
        Me.rb_todos_semestres.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rb_todos_semestres.Location = New System.Drawing.Point(14, 25)
        Me.rb_todos_semestres.Name = "rb_todos_semestres"
        Me.rb_todos_semestres.Size = New System.Drawing.Size(176, 19)
        Me.rb_todos_semestres.TabIndex = 1
        Me.rb_todos_semestres.Text = "Todos los Ciclos Escolares"
        Me.rb_todos_semestres.UseVisualStyleBackColor = True
        '
        'rb_1_semestre
        '
        Me.rb_1_semestre.AutoSize = True
        Me.rb_1_semestre.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rb_1_semestre.Location = New System.Drawing.Point(14, 58)
        Me.rb_1_semestre.Name = "rb_1_semestre"
        Me.rb_1_semestre.Size = New System.Drawing.Size(108, 19)
        Me.rb_1_semestre.TabIndex = 1
        Me.rb_1_semestre.Text = "1 Ciclo Escolar"
        Me.rb_1_semestre.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.FromArgb(CType(CType(214, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(231, Byte), Integer))
        Me.GroupBox1.Controls.Add(Me.rb_1_semestre)
        Me.GroupBox1.Controls.Add(Me.rb_todos_semestres)
        Me.GroupBox1.Enabled = False
        Me.GroupBox1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(4, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(197, 89)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Desea calcularlos de: "
        Me.GroupBox1.Visible = False
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.FromArgb(CType(CType(214, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(231, Byte), Integer))
        Me.GroupBox2.Controls.Add(Me.cb_generacion)
        Me.GroupBox2.Controls.Add(Me.cb_ciclo_escolar)
        Me.GroupBox2.Enabled = False
        Me.GroupBox2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.ForeColor = System.Drawing.Color.Black
        Me.GroupBox2.Location = New System.Drawing.Point(337, 7)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(226, 88)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        '
        'cb_ciclo_escolar
        '
        Me.cb_ciclo_escolar.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cb_ciclo_escolar.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cb_ciclo_escolar.BackColor = System.Drawing.Color.White
        Me.cb_ciclo_escolar.DisplayMember = "ciclo_escolar"
        Me.cb_ciclo_escolar.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cb_ciclo_escolar.ForeColor = System.Drawing.Color.Black
        Me.cb_ciclo_escolar.FormattingEnabled = True
        Me.cb_ciclo_escolar.Location = New System.Drawing.Point(61, 50)
        Me.cb_ciclo_escolar.Name = "cb_ciclo_escolar"
        Me.cb_ciclo_escolar.Size = New System.Drawing.Size(106, 24)
        Me.cb_ciclo_escolar.TabIndex = 1
        Me.cb_ciclo_escolar.ValueMember = "ciclo_escolar"
        Me.cb_ciclo_escolar.Visible = False
        '
        'CiclosEscolaresBindingSource
        '
        Me.CiclosEscolaresBindingSource.DataMember = "CiclosEscolares"
        Me.CiclosEscolaresBindingSource.DataSource = Me.EscolarDataSet
        '
        'CiclosEscolaresTableAdapter
        '
        Me.CiclosEscolaresTableAdapter.ClearBeforeFill = True
        '
        'ToolTip1
        '
        Me.ToolTip1.AutomaticDelay = 100
        Me.ToolTip1.IsBalloon = True
        Me.ToolTip1.ShowAlways = True
        '
        'gbEsLicenciatura
        '
        Me.gbEsLicenciatura.BackColor = System.Drawing.Color.FromArgb(CType(CType(214, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(231, Byte), Integer))
        Me.gbEsLicenciatura.Controls.Add(Me.rb_tecnica)
        Me.gbEsLicenciatura.Controls.Add(Me.rb_Posgrado)
        Me.gbEsLicenciatura.Controls.Add(Me.rb_Licenciatura)
        Me.gbEsLicenciatura.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbEsLicenciatura.Location = New System.Drawing.Point(20, 11)
        Me.gbEsLicenciatura.Name = "gbEsLicenciatura"
        Me.gbEsLicenciatura.Size = New System.Drawing.Size(139, 90)
        Me.gbEsLicenciatura.TabIndex = 0
        Me.gbEsLicenciatura.TabStop = False
        Me.gbEsLicenciatura.Text = "Selecciona el grado"
        '
        'rb_tecnica
        '
        Me.rb_tecnica.AutoSize = True
        Me.rb_tecnica.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rb_tecnica.Location = New System.Drawing.Point(10, 64)
        Me.rb_tecnica.Name = "rb_tecnica"
        Me.rb_tecnica.Size = New System.Drawing.Size(68, 19)
        Me.rb_tecnica.TabIndex = 2
        Me.rb_tecnica.TabStop = True
        Me.rb_tecnica.Text = "Técnica"
        Me.rb_tecnica.UseVisualStyleBackColor = True
        '
        'rb_Posgrado
        '
        Me.rb_Posgrado.AutoSize = True
        Me.rb_Posgrado.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rb_Posgrado.Location = New System.Drawing.Point(10, 42)
        Me.rb_Posgrado.Name = "rb_Posgrado"
        Me.rb_Posgrado.Size = New System.Drawing.Size(79, 19)
        Me.rb_Posgrado.TabIndex = 1
        Me.rb_Posgrado.TabStop = True
        Me.rb_Posgrado.Text = "Posgrado"
        Me.rb_Posgrado.UseVisualStyleBackColor = True
        '
        'rb_Licenciatura
        '
        Me.rb_Licenciatura.AutoSize = True
        Me.rb_Licenciatura.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rb_Licenciatura.Location = New System.Drawing.Point(10, 20)
        Me.rb_Licenciatura.Name = "rb_Licenciatura"
        Me.rb_Licenciatura.Size = New System.Drawing.Size(92, 19)
        Me.rb_Licenciatura.TabIndex = 0
        Me.rb_Licenciatura.Text = "Licenciatura"
        Me.rb_Licenciatura.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.GroupBox1)
        Me.Panel1.Controls.Add(Me.GroupBox4)
        Me.Panel1.Controls.Add(Me.GroupBox2)
        Me.Panel1.Location = New System.Drawing.Point(165, 4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(849, 100)
        Me.Panel1.TabIndex = 0
        Me.Panel1.Visible = False
        '
        'GroupBox4
        '
        Me.GroupBox4.BackColor = System.Drawing.Color.FromArgb(CType(CType(214, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(231, Byte), Integer))
        Me.GroupBox4.Controls.Add(Me.TextBox1)
        Me.GroupBox4.Enabled = False
        Me.GroupBox4.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox4.ForeColor = System.Drawing.Color.Black
        Me.GroupBox4.Location = New System.Drawing.Point(699, 8)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(123, 87)
        Me.GroupBox4.TabIndex = 1
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Promedio"
        Me.GroupBox4.Visible = False
        '
        'TextBox1
        '
        Me.TextBox1.AcceptsReturn = True
        Me.TextBox1.AcceptsTab = True
        Me.TextBox1.BackColor = System.Drawing.Color.White
        Me.TextBox1.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox1.ForeColor = System.Drawing.Color.Blue
        Me.TextBox1.Location = New System.Drawing.Point(51, 47)
        Me.TextBox1.MaxLength = 5
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(48, 23)
        Me.TextBox1.TabIndex = 0
        '
        'FPromedios
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(214, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(231, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1023, 701)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.gbEsLicenciatura)
        Me.Controls.Add(Me.lab_estado)
        Me.Controls.Add(Me.b_exportar)
        Me.Controls.Add(Me.b_generar)
        Me.Controls.Add(Me.dgv_promedio)
        Me.ForeColor = System.Drawing.Color.Black
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(1039, 740)
        Me.Name = "FPromedios"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Mejores Promedios"
        Me.TopMost = True
        CType(Me.dgv_promedio, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AlumnosCarrerasBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EscolarDataSet, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.CiclosEscolaresBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbEsLicenciatura.ResumeLayout(False)
        Me.gbEsLicenciatura.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dgv_promedio As System.Windows.Forms.DataGridView
    Friend WithEvents b_generar As System.Windows.Forms.Button
    Friend WithEvents cb_generacion As System.Windows.Forms.ComboBox
    Friend WithEvents EscolarDataSet As AlumnosPromedioTop10.escolarDataSet
    Friend WithEvents AlumnosCarrerasBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents AlumnosCarrerasTableAdapter As AlumnosPromedioTop10.escolarDataSetTableAdapters.AlumnosCarrerasTableAdapter
    Friend WithEvents b_exportar As System.Windows.Forms.Button
    Friend WithEvents lab_estado As System.Windows.Forms.Label
    Friend WithEvents rb_todos_semestres As System.Windows.Forms.RadioButton
    Friend WithEvents rb_1_semestre As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cb_ciclo_escolar As System.Windows.Forms.ComboBox
    Friend WithEvents CiclosEscolaresBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents CiclosEscolaresTableAdapter As AlumnosPromedioTop10.escolarDataSetTableAdapters.CiclosEscolaresTableAdapter
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents gbEsLicenciatura As System.Windows.Forms.GroupBox
    Friend WithEvents rb_Posgrado As System.Windows.Forms.RadioButton
    Friend WithEvents rb_Licenciatura As System.Windows.Forms.RadioButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents rb_tecnica As System.Windows.Forms.RadioButton

End Class
