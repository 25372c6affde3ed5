<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmLicenciaUso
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmLicenciaUso))
        Me.txtActivarApp = New System.Windows.Forms.TextBox()
        Me.BtnAceptar = New System.Windows.Forms.Button()
        Me.BtnCancelar = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.RbIrAComprarLic = New System.Windows.Forms.RadioButton()
        Me.RbIngresarCodigo = New System.Windows.Forms.RadioButton()
        Me.RbIniciarPrueba = New System.Windows.Forms.RadioButton()
        Me.LinkLabelConocerMas = New System.Windows.Forms.LinkLabel()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtActivarApp
        '
        Me.txtActivarApp.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtActivarApp.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.txtActivarApp.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtActivarApp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtActivarApp.Location = New System.Drawing.Point(10, 12)
        Me.txtActivarApp.Multiline = True
        Me.txtActivarApp.Name = "txtActivarApp"
        Me.txtActivarApp.ReadOnly = True
        Me.txtActivarApp.ShortcutsEnabled = False
        Me.txtActivarApp.Size = New System.Drawing.Size(360, 38)
        Me.txtActivarApp.TabIndex = 7
        Me.txtActivarApp.TabStop = False
        Me.txtActivarApp.Text = "Gracias por elegir MT Sheet Manager para administrar eficientemente la informació" &
    "n del libro mediante la creación grupos de hojas."
        '
        'BtnAceptar
        '
        Me.BtnAceptar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnAceptar.Location = New System.Drawing.Point(218, 192)
        Me.BtnAceptar.Name = "BtnAceptar"
        Me.BtnAceptar.Size = New System.Drawing.Size(75, 25)
        Me.BtnAceptar.TabIndex = 5
        Me.BtnAceptar.Text = "&Aceptar"
        Me.BtnAceptar.UseVisualStyleBackColor = True
        '
        'BtnCancelar
        '
        Me.BtnCancelar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnCancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCancelar.Location = New System.Drawing.Point(300, 192)
        Me.BtnCancelar.Name = "BtnCancelar"
        Me.BtnCancelar.Size = New System.Drawing.Size(75, 25)
        Me.BtnCancelar.TabIndex = 6
        Me.BtnCancelar.Text = "&Cancelar"
        Me.BtnCancelar.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RbIrAComprarLic)
        Me.GroupBox1.Controls.Add(Me.RbIngresarCodigo)
        Me.GroupBox1.Controls.Add(Me.RbIniciarPrueba)
        Me.GroupBox1.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(10, 60)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(365, 118)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Elija lo que desea hacer a continuación"
        '
        'RbIrAComprarLic
        '
        Me.RbIrAComprarLic.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RbIrAComprarLic.Location = New System.Drawing.Point(16, 69)
        Me.RbIrAComprarLic.Name = "RbIrAComprarLic"
        Me.RbIrAComprarLic.Size = New System.Drawing.Size(325, 39)
        Me.RbIrAComprarLic.TabIndex = 4
        Me.RbIrAComprarLic.TabStop = True
        Me.RbIrAComprarLic.Text = "Usar sin las características avanzadas e ir a nuestro sitio web a comprar una lice" &
    "ncia para su uso sin limitaciones."
        Me.RbIrAComprarLic.UseVisualStyleBackColor = True
        '
        'RbIngresarCodigo
        '
        Me.RbIngresarCodigo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RbIngresarCodigo.Location = New System.Drawing.Point(16, 50)
        Me.RbIngresarCodigo.Name = "RbIngresarCodigo"
        Me.RbIngresarCodigo.Size = New System.Drawing.Size(342, 17)
        Me.RbIngresarCodigo.TabIndex = 3
        Me.RbIngresarCodigo.TabStop = True
        Me.RbIngresarCodigo.Text = "Ingresar un código de activación de licencia de uso."
        Me.RbIngresarCodigo.UseVisualStyleBackColor = True
        '
        'RbIniciarPrueba
        '
        Me.RbIniciarPrueba.Checked = True
        Me.RbIniciarPrueba.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RbIniciarPrueba.Location = New System.Drawing.Point(16, 25)
        Me.RbIniciarPrueba.Name = "RbIniciarPrueba"
        Me.RbIniciarPrueba.Size = New System.Drawing.Size(342, 17)
        Me.RbIniciarPrueba.TabIndex = 2
        Me.RbIniciarPrueba.TabStop = True
        Me.RbIniciarPrueba.Text = "Iniciar un periodo de prueba de esta APP por 15 días."
        Me.RbIniciarPrueba.UseVisualStyleBackColor = True
        '
        'LinkLabelConocerMas
        '
        Me.LinkLabelConocerMas.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LinkLabelConocerMas.AutoSize = True
        Me.LinkLabelConocerMas.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabelConocerMas.Location = New System.Drawing.Point(10, 197)
        Me.LinkLabelConocerMas.Name = "LinkLabelConocerMas"
        Me.LinkLabelConocerMas.Size = New System.Drawing.Size(158, 13)
        Me.LinkLabelConocerMas.TabIndex = 7
        Me.LinkLabelConocerMas.TabStop = True
        Me.LinkLabelConocerMas.Text = "Conocer más acerca de MTSM"
        '
        'FrmLicenciaUso
        '
        Me.AcceptButton = Me.BtnAceptar
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.BtnCancelar
        Me.ClientSize = New System.Drawing.Size(384, 226)
        Me.Controls.Add(Me.LinkLabelConocerMas)
        Me.Controls.Add(Me.txtActivarApp)
        Me.Controls.Add(Me.BtnAceptar)
        Me.Controls.Add(Me.BtnCancelar)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.HelpButton = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmLicenciaUso"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "MT Sheet Manager: Licencia de uso de aplicación"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtActivarApp As System.Windows.Forms.TextBox
    Friend WithEvents BtnAceptar As System.Windows.Forms.Button
    Friend WithEvents BtnCancelar As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RbIrAComprarLic As System.Windows.Forms.RadioButton
    Friend WithEvents RbIngresarCodigo As System.Windows.Forms.RadioButton
    Friend WithEvents RbIniciarPrueba As System.Windows.Forms.RadioButton
    Friend WithEvents LinkLabelConocerMas As System.Windows.Forms.LinkLabel
End Class
