<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmActivacion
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmActivacion))
        Me.txtIDActivacion = New System.Windows.Forms.TextBox()
        Me.txtActivarApp = New System.Windows.Forms.TextBox()
        Me.LblCodigoActivacion = New System.Windows.Forms.Label()
        Me.LinkLabelComprar = New System.Windows.Forms.LinkLabel()
        Me.BtnAceptar = New System.Windows.Forms.Button()
        Me.BtnCancelar = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'txtIDActivacion
        '
        Me.txtIDActivacion.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtIDActivacion.Location = New System.Drawing.Point(138, 154)
        Me.txtIDActivacion.Name = "txtIDActivacion"
        Me.txtIDActivacion.Size = New System.Drawing.Size(220, 22)
        Me.txtIDActivacion.TabIndex = 1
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
        Me.txtActivarApp.Size = New System.Drawing.Size(365, 130)
        Me.txtActivarApp.TabIndex = 21
        Me.txtActivarApp.TabStop = False
        Me.txtActivarApp.Text = resources.GetString("txtActivarApp.Text")
        '
        'LblCodigoActivacion
        '
        Me.LblCodigoActivacion.AutoSize = True
        Me.LblCodigoActivacion.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblCodigoActivacion.Location = New System.Drawing.Point(10, 160)
        Me.LblCodigoActivacion.Name = "LblCodigoActivacion"
        Me.LblCodigoActivacion.Size = New System.Drawing.Size(118, 13)
        Me.LblCodigoActivacion.TabIndex = 23
        Me.LblCodigoActivacion.Text = "Código de activación:"
        '
        'LinkLabelComprar
        '
        Me.LinkLabelComprar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LinkLabelComprar.AutoSize = True
        Me.LinkLabelComprar.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabelComprar.Location = New System.Drawing.Point(10, 206)
        Me.LinkLabelComprar.Name = "LinkLabelComprar"
        Me.LinkLabelComprar.Size = New System.Drawing.Size(92, 13)
        Me.LinkLabelComprar.TabIndex = 2
        Me.LinkLabelComprar.TabStop = True
        Me.LinkLabelComprar.Text = "Comprar licencia"
        '
        'BtnAceptar
        '
        Me.BtnAceptar.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.BtnAceptar.Location = New System.Drawing.Point(218, 202)
        Me.BtnAceptar.Name = "BtnAceptar"
        Me.BtnAceptar.Size = New System.Drawing.Size(75, 25)
        Me.BtnAceptar.TabIndex = 3
        Me.BtnAceptar.Text = "&Aceptar"
        Me.BtnAceptar.UseVisualStyleBackColor = True
        '
        'BtnCancelar
        '
        Me.BtnCancelar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnCancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCancelar.Location = New System.Drawing.Point(300, 202)
        Me.BtnCancelar.Name = "BtnCancelar"
        Me.BtnCancelar.Size = New System.Drawing.Size(75, 25)
        Me.BtnCancelar.TabIndex = 4
        Me.BtnCancelar.Text = "&Cancelar"
        Me.BtnCancelar.UseVisualStyleBackColor = True
        '
        'FrmActivacion
        '
        Me.AcceptButton = Me.BtnAceptar
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.BtnCancelar
        Me.ClientSize = New System.Drawing.Size(384, 236)
        Me.Controls.Add(Me.BtnAceptar)
        Me.Controls.Add(Me.BtnCancelar)
        Me.Controls.Add(Me.LinkLabelComprar)
        Me.Controls.Add(Me.txtIDActivacion)
        Me.Controls.Add(Me.txtActivarApp)
        Me.Controls.Add(Me.LblCodigoActivacion)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmActivacion"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Activar Aplicación"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtIDActivacion As TextBox
    Friend WithEvents txtActivarApp As TextBox
    Friend WithEvents LblCodigoActivacion As Label
    Friend WithEvents LinkLabelComprar As LinkLabel
    Friend WithEvents BtnAceptar As Button
    Friend WithEvents BtnCancelar As Button
End Class
