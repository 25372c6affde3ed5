' Sustituto del runtime de VSTO (Microsoft.Office.Tools): la clase base del complemento, los paneles de
' tareas personalizados y los tipos de la cinta que usa el complemento. El anfitrión (ExcelHost) muestra
' los paneles y dispara Startup y Shutdown.
Imports Microsoft.Office.Core

Namespace Microsoft.Office.Tools
    Public Class AddInBase
        Public Event Startup As EventHandler
        Public Event Shutdown As EventHandler

        Public ReadOnly Property CustomTaskPanes As New CustomTaskPaneCollection

        ''' <summary>Lo llama el anfitrión cuando el complemento queda cargado.</summary>
        Public Sub DispararStartup()
            RaiseEvent Startup(Me, EventArgs.Empty)
        End Sub

        ''' <summary>Lo llama el anfitrión al cerrarse.</summary>
        Public Sub DispararShutdown()
            RaiseEvent Shutdown(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class CustomTaskPaneCollection
        Inherits System.Collections.ObjectModel.Collection(Of CustomTaskPane)

        ''' <summary>Avisa al anfitrión de que un panel nuevo debe mostrarse en su ventana.</summary>
        Public Event PanelAgregado(panel As CustomTaskPane)

        Public Overloads Function Add(control As UserControl, title As String, window As Object) As CustomTaskPane
            Dim panel As New CustomTaskPane(control, title, window)
            MyBase.Add(panel)
            RaiseEvent PanelAgregado(panel)
            Return panel
        End Function
    End Class

    ''' <summary>
    ''' Un panel de tareas: guarda su posición de anclaje y su tamaño y los aplica al control, que el
    ''' anfitrión coloca en la ventana de Excel a la que pertenece.
    ''' </summary>
    Public Class CustomTaskPane
        Public Event VisibleChanged As EventHandler
        Public Event DockPositionChanged As EventHandler

        Public ReadOnly Property Control As UserControl
        Public ReadOnly Property Title As String
        Public ReadOnly Property Window As Object
        Private _visible As Boolean
        Private _dock As MsoCTPDockPosition = MsoCTPDockPosition.msoCTPDockPositionRight

        Friend Sub New(control As UserControl, title As String, window As Object)
            Me.Control = control
            Me.Title = title
            Me.Window = window
        End Sub

        ' Como en Office, el control se carga (Load) a su tamaño de diseño y después toma el del panel
        Private Sub Aplicar(cambio As Action)
            If Control.Created Then cambio() Else AddHandler Control.Load, Sub() cambio()
        End Sub

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                If value = _visible Then Return
                _visible = value
                RaiseEvent VisibleChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property DockPosition As MsoCTPDockPosition
            Get
                Return _dock
            End Get
            Set(value As MsoCTPDockPosition)
                If value = _dock Then Return
                _dock = value
                RaiseEvent DockPositionChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property Width As Integer
            Get
                Return Control.Width
            End Get
            Set(value As Integer)
                Aplicar(Sub() Control.Width = value)
            End Set
        End Property

        Public Property Height As Integer
            Get
                Return Control.Height
            End Get
            Set(value As Integer)
                Aplicar(Sub() Control.Height = value)
            End Set
        End Property
    End Class
End Namespace

Namespace Microsoft.Office.Tools.Ribbon
    Public Class RibbonBase
    End Class

    Public Class RibbonToggleButton
        Public Property Label As String
        Public Property Checked As Boolean
        Public Event Click(sender As Object, e As RibbonControlEventArgs)

        ''' <summary>Un clic del usuario: cambia el estado y avisa al complemento, como hace Excel.</summary>
        Public Sub PerformClick()
            Checked = Not Checked
            RaiseEvent Click(Me, New RibbonControlEventArgs)
        End Sub
    End Class

    Public Class RibbonControlEventArgs
        Inherits EventArgs
    End Class
End Namespace
