Imports System.Reflection

''' <summary>
''' Contesta, en orden, los diálogos modales que abre el complemento mientras una prueba actúa, y guarda
''' el texto de cada uno. Un diálogo sin respuesta prevista se cierra con Aceptar o Cancelar.
''' </summary>
Public NotInheritable Class Dialogos
    Implements IDisposable

    Private ReadOnly respuestas As New Queue(Of Action(Of Form))
    Private ReadOnly atendidos As New HashSet(Of Form)
    Private WithEvents reloj As New Timer With {.Interval = 40}
    Public ReadOnly Property Vistos As New List(Of String)

    Public Sub New(ParamArray respuestas As Action(Of Form)())
        For Each r In respuestas
            Me.respuestas.Enqueue(r)
        Next
        reloj.Start()
    End Sub

    ''' <summary>Pulsa el botón con ese texto (Yes, No, OK, Cancel en los mensajes; el de la ventana en las demás).</summary>
    Public Shared Function Pulsar(texto As String) As Action(Of Form)
        Return Sub(f) Boton(f, texto).PerformClick()
    End Function

    Public Shared Function Boton(f As Control, texto As String) As Button
        For Each c As Control In f.Controls
            If TypeOf c Is Button AndAlso c.Text.Replace("&", "").Trim().Equals(texto, StringComparison.OrdinalIgnoreCase) Then Return c
            Dim b = Boton(c, texto)
            If b IsNot Nothing Then Return b
        Next
        Return Nothing
    End Function

    ''' <summary>El mensaje de un MessageBox, o el título de otra ventana.</summary>
    Public Shared Function Texto(f As Form) As String
        Dim campo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        Return If(campo Is Nothing, f.Text, f.Text & ": " & CStr(campo.GetValue(f)))
    End Function

    Private Sub reloj_Tick(sender As Object, e As EventArgs) Handles reloj.Tick
        For Each f In Application.OpenForms.Cast(Of Form).ToList()
            If Not f.Modal OrElse Not f.Visible OrElse atendidos.Contains(f) Then Continue For
            atendidos.Add(f)
            Vistos.Add(Texto(f))
            If respuestas.Count > 0 Then
                respuestas.Dequeue()(f)
            Else
                Dim b = If(Boton(f, "OK"), If(Boton(f, "Aceptar"), Boton(f, "Cancel")))
                If b IsNot Nothing Then b.PerformClick() Else f.Close()
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        reloj.Stop()
    End Sub
End Class
