' Sustituto de Office core (Microsoft.Office.Core): CommandBars con su evento OnUpdate y las
' posiciones de anclaje de los paneles de tareas.
Namespace Microsoft.Office.Core
    Public Class CommandBars
        Private manejadores As Action
        Private ReadOnly barras As New List(Of CommandBar) From {New CommandBar("Worksheet Menu Bar")}
        Private enOnUpdate As Boolean
        Private refrescoPendiente As Boolean
        Private ReadOnly hiloInterfaz As Integer = Threading.Thread.CurrentThread.ManagedThreadId

        ' Como Excel, que refresca sus barras (y lanza OnUpdate) en cuanto queda libre tras cargar el complemento
        Public Custom Event OnUpdate As Action
            AddHandler(value As Action)
                manejadores = CType([Delegate].Combine(manejadores, value), Action)
                ProgramarRefresco()
            End AddHandler
            RemoveHandler(value As Action)
                manejadores = CType([Delegate].Remove(manejadores, value), Action)
            End RemoveHandler
            RaiseEvent()
                manejadores?.Invoke()
            End RaiseEvent
        End Event

        ' Índice desde 1 o nombre de la barra
        Default Public ReadOnly Property Item(Index As Object) As CommandBar
            Get
                Dim barra = If(TypeOf Index Is String, barras.FirstOrDefault(Function(b) String.Equals(b.Nombre, CStr(Index), StringComparison.OrdinalIgnoreCase)), barras.ElementAtOrDefault(CInt(Index) - 1))
                If barra Is Nothing Then Throw New ArgumentException("No existe la barra de comandos '" & CStr(Index) & "'.")
                Return barra
            End Get
        End Property

        ' El sustituto de Excel llama aquí al terminar un cambio de hojas: OnUpdate se lanza cuando la interfaz queda
        ' libre, como Excel, que no lo lanza mientras corre el código del complemento. Un cambio hecho dentro de un
        ' manejador de OnUpdate no lo vuelve a lanzar, y sus excepciones no llegan a quien hizo el cambio
        Friend Sub LanzarOnUpdate()
            If enOnUpdate Then Return
            ProgramarRefresco()
        End Sub

        Private Sub Lanzar()
            If enOnUpdate Then Return
            enOnUpdate = True
            Try
                RaiseEvent OnUpdate()
            Catch ex As Exception
                System.Diagnostics.Debug.WriteLine("Excepción en un manejador de OnUpdate: " & ex.Message)
            Finally
                enOnUpdate = False
            End Try
        End Sub

        Private Sub ProgramarRefresco()
            If refrescoPendiente OrElse Threading.Thread.CurrentThread.ManagedThreadId <> hiloInterfaz Then Return
            refrescoPendiente = True
            Dim reloj As New Timer With {.Interval = 1}
            AddHandler reloj.Tick, Sub()
                                       reloj.Dispose()
                                       refrescoPendiente = False
                                       Lanzar()
                                   End Sub
            reloj.Start()
        End Sub
    End Class

    Public Class CommandBar
        Friend ReadOnly Nombre As String
        Public Property Enabled As Boolean = True

        Friend Sub New(nombre As String)
            Me.Nombre = nombre
        End Sub
    End Class
    Public Enum MsoCTPDockPosition
        msoCTPDockPositionLeft = 0
        msoCTPDockPositionTop = 1
        msoCTPDockPositionRight = 2
        msoCTPDockPositionBottom = 3
        msoCTPDockPositionFloating = 4
    End Enum
End Namespace
