' Declares the designer-side members of a Windows Forms user control: context-menu items for
' mailing, reordering, copying, pasting and importing sheets, state for the last selected sheet
' node and the tree's text colour, and native Windows declarations for window border colour,
' corner rounding and rounded-rectangle regions.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Excel
Imports System.Media
Imports System.Security.Permissions
Imports System.Security.Cryptography
Imports System.Runtime.InteropServices

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class MiPanelControl
    Inherits System.Windows.Forms.UserControl

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because these are declared WithEvents, methods with a Handles clause on them receive their
    ''' Click and other events.
    ''' </summary>
    Friend WithEvents ItemCompartirPorCorreo As ToolStripMenuItem
    Friend WithEvents ItemCompartirPorCorreoHojaSuelta As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator19 As ToolStripSeparator
    Friend WithEvents ItemCompartirGrupoDeHojasPorCorreo As ToolStripMenuItem
    Friend WithEvents ItemReordenarHojasDelGrupo As ToolStripMenuItem
    Friend WithEvents ItemOrdenAscendente As ToolStripMenuItem
    Friend WithEvents ItemOrdenDescendente As ToolStripMenuItem
    Friend WithEvents ItemCopiarHoja As ToolStripMenuItem
    Friend WithEvents ItemCopiarHojaSuelta As ToolStripMenuItem
    Friend WithEvents ItemPegarEnCarpeta As ToolStripMenuItem
    Friend WithEvents ItemPegarEnRaiz As ToolStripMenuItem
    Friend WithEvents ItemImportarEnRaiz As ToolStripMenuItem
    Friend WithEvents ItemImportarEnCarpeta As ToolStripMenuItem

    ' Todas las variables necesarias van a ser aquí

    Dim ultimoNodoHojaSeleccionado As TreeNode

    ''' <summary>
    ''' Color is a structure, so until it is assigned this field holds Color.Empty rather than any
    ''' visible colour.
    ''' </summary>
    Dim ColorLetraDefTreeview As Color
    Public OpcionResalteParaNombresHojas As String


    ''' <summary>
    ''' Attribute ids for the attr argument of DwmSetWindowAttribute; the value is passed by
    ''' reference, so an Integer value needs attrSize 4.
    ''' </summary>
    Private Const DWMWA_BORDER_COLOR As Integer = 34
    Private Const DWMWA_WINDOW_CORNER_PREFERENCE As Integer = 33
    ''' <summary>
    ''' Passed as attrValue together with DWMWA_WINDOW_CORNER_PREFERENCE to request small rounded
    ''' corners.
    ''' </summary>
    Private Const DWMWCP_ROUNDSMALL As Integer = 3

    ''' <summary>
    ''' Returns an HRESULT, zero on success; a nonzero result means the attribute was not applied.
    ''' </summary>
    <DllImport("dwmapi.dll", EntryPoint:="DwmSetWindowAttribute")>
    Private Shared Function DwmSetWindowAttribute(ByVal hwnd As IntPtr, ByVal attr As Integer, ByRef attrValue As Integer, ByVal attrSize As Integer) As Integer
    End Function

    ''' <summary>
    ''' The returned GDI region handle belongs to the caller until it is given to a window with
    ''' SetWindowRgn; otherwise it must be freed with DeleteObject.
    ''' </summary>
    <DllImport("gdi32.dll", EntryPoint:="CreateRoundRectRgn")>
    Private Shared Function CreateRoundRectRgn(ByVal nLeftRect As Integer, ByVal nTopRect As Integer, ByVal nRightRect As Integer, ByVal nBottomRect As Integer, ByVal nWidthEllipse As Integer, ByVal nHeightEllipse As Integer) As IntPtr
    End Function

    ''' <summary>
    ''' Frees a GDI object handle such as a region from CreateRoundRectRgn; it returns False if the
    ''' handle is invalid or still selected into a device context.
    ''' </summary>
    <DllImport("gdi32.dll", EntryPoint:="DeleteObject")>
    Private Shared Function DeleteObject(ByVal hObject As IntPtr) As Boolean
    End Function

End Class
