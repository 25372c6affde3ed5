''' <summary>
''' A dialog for two export choices: whether to carry the configuration along, and whether sheets go
''' to independent files or a single file. On load it applies the DlgBackColor/DlgForeColor theme
''' and restores both choices from string settings. Accepting writes them back and returns OK. Group
''' boxes and radio buttons are drawn by shared theme paint helpers.
''' </summary>
Public Class FrmExportarOpciones
    Private Sub FrmExportarOpciones_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.BackColor = DlgBackColor
        txtActivarApp.BackColor = DlgBackColor
        txtActivarApp.ForeColor = DlgForeColor

        GroupBox1.BackColor = DlgBackColor
        GroupBox1.ForeColor = DlgForeColor

        GroupBox2.BackColor = DlgBackColor
        GroupBox2.ForeColor = DlgForeColor

        RbNochkLlevarConfig.BackColor = DlgBackColor
        RbNochkLlevarConfig.ForeColor = DlgForeColor

        RbchkLlevarConfig.BackColor = DlgBackColor
        RbchkLlevarConfig.ForeColor = DlgForeColor

        RbUnSoloArchivo.BackColor = DlgBackColor
        RbUnSoloArchivo.ForeColor = DlgForeColor

        RbArchivosIndependientes.BackColor = DlgBackColor
        RbArchivosIndependientes.ForeColor = DlgForeColor

        ' Both settings are strings, and an empty value is treated the same as "1", so the first
        ' run defaults to not carrying the configuration and to independent files.
        Dim defaultLlevarConfig As String = My.Settings.DlgExportarOpcionesDef
        Dim defaultSepHojas As String = My.Settings.DlgExportarOpcionesSepHojasDef
        If defaultLlevarConfig = "1" Or defaultLlevarConfig = "" Then
            RbNochkLlevarConfig.Checked = True
        Else
            RbchkLlevarConfig.Checked = True
        End If
        ' A disabled radio button must not remain selected, so the stored choice is overridden
        ' with the other option.
        If RbchkLlevarConfig.Enabled = False Then
            RbNochkLlevarConfig.Checked = True
        End If

        ' Here any value other than "1" or "" selects the single-file option; for example, "0"
        ' selects it.
        If defaultSepHojas = "1" Or defaultSepHojas = "" Then
            RbArchivosIndependientes.Checked = True
        Else
            RbUnSoloArchivo.Checked = True
        End If
        If RbUnSoloArchivo.Enabled = False Then
            RbArchivosIndependientes.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' One handler serves both group boxes through the Handles list.
    ''' </summary>
    Private Sub GroupBox1_Paint(sender As Object, e As PaintEventArgs) Handles GroupBox1.Paint,
                                                                               GroupBox2.Paint
        PintarGroupBoxColorTema(sender, e)
    End Sub

    Private Sub RbNochkLlevarConfig_Paint(sender As Object, e As PaintEventArgs) Handles RbNochkLlevarConfig.Paint,
                                                                                        RbchkLlevarConfig.Paint,
                                                                                        RbUnSoloArchivo.Paint,
                                                                                        RbArchivosIndependientes.Paint
        PintarRbColorTema(sender, e)
    End Sub

    ''' <summary>
    ''' Writes the codes that Load reads back: configuration "1"/"2", sheets "1"/"0". If neither
    ''' button in a pair is checked, that setting keeps its old value.
    ''' </summary>
    Private Sub BtnAceptar_Click(sender As Object, e As EventArgs) Handles BtnAceptar.Click
        'CONFIG
        If RbNochkLlevarConfig.Checked Then
            My.Settings.DlgExportarOpcionesDef = "1"
        ElseIf RbchkLlevarConfig.Checked Then
            My.Settings.DlgExportarOpcionesDef = "2"
        End If

        'HOJAS
        If RbArchivosIndependientes.Checked Then
            My.Settings.DlgExportarOpcionesSepHojasDef = "1"
        ElseIf RbUnSoloArchivo.Checked Then
            My.Settings.DlgExportarOpcionesSepHojasDef = "0"
        End If

        ' Saving before closing persists the choices for the next time the dialog opens.
        My.Settings.Save()
        DialogResult = DialogResult.OK
        Close()
    End Sub
End Class
