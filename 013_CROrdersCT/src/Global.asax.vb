Imports System.Web
Imports System.Web.SessionState
Imports crystaldecisions.reportsource
Imports crystaldecisions.shared
Imports System.Web.UI.HtmlControls

''' <summary>
''' ASP.NET binds these handlers by name, so renaming one stops it from firing.
''' </summary>
Public Class [Global]
    Inherits System.Web.HttpApplication

#Region " Component Designer Generated Code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub

#End Region

    ''' <summary>
    ''' Runs once per application domain, before the first request is handled.
    ''' </summary>
    Public Sub Application_Start(ByVal sender As Object, ByVal e As EventArgs)
        ' Fires when the application is started

    End Sub

    ''' <summary>
    ''' Runs on the first request of each new session.
    ''' </summary>
    Public Sub Session_Start(ByVal sender As Object, ByVal e As EventArgs)
        ' Fires when the session is started

    End Sub

    ' Fires at the beginning of each request
    Public Sub Application_BeginRequest(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    ' Fires upon attempting to authenticate the use
    Public Sub Application_AuthenticateRequest(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    ' Fires when an error occurs
    Public Sub Application_Error(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    ' Fires when the session ends
    Public Sub Session_End(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    ' Fires when the application ends
    Public Sub Application_End(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

End Class
