' Sustituto de Outlook: la clase que CreateObject("Outlook.Application") encuentra por su ProgId. Da un
' correo nuevo con asunto, cuerpo y adjuntos, que Display muestra en una ventana sencilla.
Imports System.Runtime.InteropServices

Namespace Microsoft.Office.Interop.Outlook
    <ProgId("Outlook.Application")>
    Public Class Application
        Public Function CreateItem(ItemType As Integer) As MailItem
            Return New MailItem
        End Function
    End Class

    Public Class MailItem
        Public Property Subject As String = ""
        Public Property Body As String = ""
        Public ReadOnly Property Attachments As New Attachments

        Public Sub Display()
            Dim ventana As New Form With {.Text = Subject, .Width = 500, .Height = 300}
            ventana.Controls.Add(New TextBox With {.Multiline = True, .ReadOnly = True, .Dock = DockStyle.Fill,
                .Text = Body & vbCrLf & vbCrLf & String.Join(vbCrLf, Attachments.Rutas)})
            ventana.Show()
        End Sub
    End Class

    Public Class Attachments
        Friend ReadOnly Rutas As New List(Of String)

        Public Sub Add(Source As Object)
            Rutas.Add(CStr(Source))
        End Sub
    End Class
End Namespace
