Imports System.ServiceProcess

Public Class ServiceOne
    Inherits System.ServiceProcess.ServiceBase

#Region " Component Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

        ' Ensure "event source" exists for this service
        If System.Diagnostics.EventLog.SourceExists("ServiceOne") AndAlso _
           System.Diagnostics.EventLog.LogNameFromSourceName("ServiceOne", ".") <> "ServiceOneLog" Then
            ' The service's installer registers it in the Application log; move it.
            System.Diagnostics.EventLog.DeleteEventSource("ServiceOne")
        End If
        If Not System.Diagnostics.EventLog.SourceExists( _
               "ServiceOne") Then
            ' Creating a source needs administrator rights, so the first run must be elevated.
            ' SourceExists searches every log, including ones an unprivileged account cannot read.
            System.Diagnostics.EventLog.CreateEventSource( _
               "ServiceOne", "ServiceOneLog")
        End If

        ' Set the source name for writing log entries.(OnStart/OnStop functions)
        EventLog1.Source = "ServiceOne"

        ' Must name the log the source is registered under, which is made sure above.
        EventLog1.Log = "ServiceOneLog"
    End Sub

    'Overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    ' The main entry point for the process
    Shared Sub Main()
        Dim ServicesToRun() As System.ServiceProcess.ServiceBase

        ServicesToRun = New System.ServiceProcess.ServiceBase() {New ServiceOne()}

        ' Blocks until every listed service has stopped.
        System.ServiceProcess.ServiceBase.Run(ServicesToRun)
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    ' NOTE: The following procedure is required by the Component Designer
    ' It can be modified using the Component Designer.
    ' Do not modify it using the code editor.
    Friend WithEvents EventLog1 As System.Diagnostics.EventLog
    Private Sub InitializeComponent()
        Me.EventLog1 = New System.Diagnostics.EventLog
        CType(Me.EventLog1, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'ServiceOne
        '
        Me.ServiceName = "ServiceOne"
        CType(Me.EventLog1, System.ComponentModel.ISupportInitialize).EndInit()

    End Sub

#End Region

    Protected Overrides Sub OnStart(ByVal args() As String)

        EventLog1.WriteEntry("ServiceOne is starting")

    End Sub

    Protected Overrides Sub OnStop()

        EventLog1.WriteEntry("ServiceOne is stopping")

    End Sub

End Class
