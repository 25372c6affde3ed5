<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmExportarOpciones
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmExportarOpciones))
        txtActivarApp = New TextBox()
        BtnAceptar = New Button()
        BtnCancelar = New Button()
        GroupBox1 = New GroupBox()
        RbchkLlevarConfig = New RadioButton()
        RbNochkLlevarConfig = New RadioButton()
        GroupBox2 = New GroupBox()
        RbArchivosIndependientes = New RadioButton()
        RbUnSoloArchivo = New RadioButton()
        GroupBox1.SuspendLayout()
        GroupBox2.SuspendLayout()
        SuspendLayout()
        ' 
        ' txtActivarApp
        ' 
        txtActivarApp.BorderStyle = BorderStyle.None
        txtActivarApp.Cursor = Cursors.Arrow
        txtActivarApp.Font = New Font("Segoe UI", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        txtActivarApp.ForeColor = SystemColors.ControlText
        txtActivarApp.Location = New Point(10, 12)
        txtActivarApp.Multiline = True
        txtActivarApp.Name = "txtActivarApp"
        txtActivarApp.ReadOnly = True
        txtActivarApp.ShortcutsEnabled = False
        txtActivarApp.Size = New Size(360, 50)
        txtActivarApp.TabIndex = 11
        txtActivarApp.TabStop = False
        txtActivarApp.Text = "Si está exportando también la configuración de grupos de hojas, estos grupos tambien podrán ser leidos en MT Sheet Manager de otro usuario."
        ' 
        ' BtnAceptar
        ' 
        BtnAceptar.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        BtnAceptar.DialogResult = DialogResult.OK
        BtnAceptar.Location = New Point(223, 251)
        BtnAceptar.Name = "BtnAceptar"
        BtnAceptar.Size = New Size(75, 25)
        BtnAceptar.TabIndex = 4
        BtnAceptar.Text = "&Aceptar"
        BtnAceptar.UseVisualStyleBackColor = True
        ' 
        ' BtnCancelar
        ' 
        BtnCancelar.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        BtnCancelar.DialogResult = DialogResult.Cancel
        BtnCancelar.Location = New Point(305, 251)
        BtnCancelar.Name = "BtnCancelar"
        BtnCancelar.Size = New Size(75, 25)
        BtnCancelar.TabIndex = 5
        BtnCancelar.Text = "&Cancelar"
        BtnCancelar.UseVisualStyleBackColor = True
        ' 
        ' GroupBox1
        ' 
        GroupBox1.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        GroupBox1.Controls.Add(RbchkLlevarConfig)
        GroupBox1.Controls.Add(RbNochkLlevarConfig)
        GroupBox1.Font = New Font("Segoe UI", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        GroupBox1.Location = New Point(10, 155)
        GroupBox1.Name = "GroupBox1"
        GroupBox1.Size = New Size(370, 85)
        GroupBox1.TabIndex = 1
        GroupBox1.TabStop = False
        GroupBox1.Text = "Exportar configuración de grupo"
        ' 
        ' RbchkLlevarConfig
        ' 
        RbchkLlevarConfig.FlatStyle = FlatStyle.Flat
        RbchkLlevarConfig.Location = New Point(16, 50)
        RbchkLlevarConfig.Name = "RbchkLlevarConfig"
        RbchkLlevarConfig.Size = New Size(343, 17)
        RbchkLlevarConfig.TabIndex = 3
        RbchkLlevarConfig.TabStop = True
        RbchkLlevarConfig.Text = "Exportar las hojas asi como la configuración de su grupo."
        RbchkLlevarConfig.UseVisualStyleBackColor = True
        ' 
        ' RbNochkLlevarConfig
        ' 
        RbNochkLlevarConfig.Checked = True
        RbNochkLlevarConfig.FlatStyle = FlatStyle.Flat
        RbNochkLlevarConfig.Location = New Point(16, 25)
        RbNochkLlevarConfig.Name = "RbNochkLlevarConfig"
        RbNochkLlevarConfig.Size = New Size(343, 17)
        RbNochkLlevarConfig.TabIndex = 2
        RbNochkLlevarConfig.TabStop = True
        RbNochkLlevarConfig.Text = "Exportar solo las hojas, sin la configuración de su grupo."
        RbNochkLlevarConfig.UseVisualStyleBackColor = True
        ' 
        ' GroupBox2
        ' 
        GroupBox2.Controls.Add(RbArchivosIndependientes)
        GroupBox2.Controls.Add(RbUnSoloArchivo)
        GroupBox2.Font = New Font("Segoe UI", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        GroupBox2.Location = New Point(10, 60)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Size = New Size(370, 85)
        GroupBox2.TabIndex = 12
        GroupBox2.TabStop = False
        GroupBox2.Text = "Exportar hojas "
        ' 
        ' RbArchivosIndependientes
        ' 
        RbArchivosIndependientes.FlatStyle = FlatStyle.Flat
        RbArchivosIndependientes.Location = New Point(16, 50)
        RbArchivosIndependientes.Name = "RbArchivosIndependientes"
        RbArchivosIndependientes.Size = New Size(343, 17)
        RbArchivosIndependientes.TabIndex = 3
        RbArchivosIndependientes.TabStop = True
        RbArchivosIndependientes.Text = "Exportar hojas cada una como archivo independiente"
        RbArchivosIndependientes.UseVisualStyleBackColor = True
        ' 
        ' RbUnSoloArchivo
        ' 
        RbUnSoloArchivo.Checked = True
        RbUnSoloArchivo.FlatStyle = FlatStyle.Flat
        RbUnSoloArchivo.Location = New Point(16, 25)
        RbUnSoloArchivo.Name = "RbUnSoloArchivo"
        RbUnSoloArchivo.Size = New Size(343, 17)
        RbUnSoloArchivo.TabIndex = 2
        RbUnSoloArchivo.TabStop = True
        RbUnSoloArchivo.Text = "Exportar todas las hojas en un solo archivo"
        RbUnSoloArchivo.UseVisualStyleBackColor = True
        ' 
        ' FrmExportarOpciones
        ' 
        AutoScaleDimensions = New SizeF(6F, 13F)
        AutoScaleMode = AutoScaleMode.Font
        CancelButton = BtnCancelar
        ClientSize = New Size(389, 286)
        Controls.Add(GroupBox1)
        Controls.Add(GroupBox2)
        Controls.Add(txtActivarApp)
        Controls.Add(BtnAceptar)
        Controls.Add(BtnCancelar)
        Font = New Font("Segoe UI", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        FormBorderStyle = FormBorderStyle.FixedDialog
        Icon = CType(resources.GetObject("$this.Icon"), Icon)
        MaximizeBox = False
        MinimizeBox = False
        Name = "FrmExportarOpciones"
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        Text = "Exportar como libro de MS Excel"
        GroupBox1.ResumeLayout(False)
        GroupBox2.ResumeLayout(False)
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents txtActivarApp As TextBox
    Friend WithEvents BtnAceptar As Button
    Friend WithEvents BtnCancelar As Button
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents RbchkLlevarConfig As RadioButton
    Friend WithEvents RbNochkLlevarConfig As RadioButton
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents RbArchivosIndependientes As RadioButton
    Friend WithEvents RbUnSoloArchivo As RadioButton
End Class
