''' <summary>
''' A TreeView that reduces flicker: once its native handle exists, it asks the control to
''' double-buffer its own painting and applies the Explorer visual theme. It also swallows
''' background-erase messages so the background is never filled separately before each repaint.
''' </summary>
Public Class FlickerFreeTreeView
    Inherits System.Windows.Forms.TreeView

    Private Const WM_ERASEBKGND As Integer = 20
    <Runtime.InteropServices.DllImport("user32.dll", CharSet:=Runtime.InteropServices.CharSet.Auto)>
    Private Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wp As IntPtr, ByVal lp As IntPtr) As IntPtr
    End Function

    <Runtime.InteropServices.DllImport("uxtheme.dll", CharSet:=Runtime.InteropServices.CharSet.Auto)>
    Private Shared Function SetWindowTheme(ByVal hWnd As IntPtr, ByVal pszSubAppName As String, ByVal pszSubIdList As String) As Integer
    End Function

    Private Const TVFIRST As Integer = &H1100
    Private Const TVM_SETEXTENDEDSTYLE As Integer = TVFIRST + 44
    Private Const TVS_EX_DOUBLEBUFFER As Integer = &H4

    Protected Overrides Sub OnHandleCreated(ByVal e As EventArgs)
        MyBase.OnHandleCreated(e)
        Try
            If Me.Handle <> IntPtr.Zero Then
                ' The mask goes in wParam and the value in lParam, so passing the flag in both
                ' turns on only double buffering and leaves other extended styles as they were.
                SendMessage(Me.Handle, TVM_SETEXTENDEDSTYLE, New IntPtr(TVS_EX_DOUBLEBUFFER), New IntPtr(TVS_EX_DOUBLEBUFFER))
                SetWindowTheme(Me.Handle, "Explorer", Nothing)
            End If
        Catch ex As Exception
            ' A failure is only logged, and the tree keeps working without the extra styles.
            Debug.WriteLine("Aviso controlado en la inicialización de hardware del árbol: " & ex.Message)
        End Try
    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        If m.Msg = WM_ERASEBKGND Then
            ' Answering here without calling the base class skips the background fill that would
            ' otherwise flash before each repaint.
            m.Result = IntPtr.Zero
        Else
            MyBase.WndProc(m)
        End If
    End Sub
End Class
