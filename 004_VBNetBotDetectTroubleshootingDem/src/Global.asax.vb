Imports System.ComponentModel
Imports System.Web
Imports System.Web.SessionState

''' <summary>
''' Global.asax.
''' </summary>
Public Class [Global]
  Inherits HttpApplication

  ''' <summary>
  ''' Designer variable.
  ''' </summary>
  Private components As IContainer

  ''' <summary>
  ''' Global constructor.
  ''' </summary>
  Public Sub New()
    InitializeComponent()
  End Sub

  ''' <summary>
  ''' Designer initialization.
  ''' </summary>
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    components = New Container()
  End Sub

  ''' <summary>
  ''' Application start event handler.
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  Public Sub Application_Start(ByVal sender As Object, ByVal e As EventArgs)
  End Sub

  ''' <summary>
  ''' Session start event handler.
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  Public Sub Session_Start(ByVal sender As Object, ByVal e As EventArgs)
  End Sub

  ''' <summary>
  ''' Begin request event handler.
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  Public Sub Application_BeginRequest(ByVal sender As Object, ByVal e As EventArgs)
  End Sub

  ''' <summary>
  ''' Request authenticated event handler.
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  Public Sub Application_AuthenticateRequest(ByVal sender As Object, ByVal e As EventArgs)
  End Sub

  ''' <summary>
  ''' Application error event handler.
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  Public Sub Application_Error(ByVal sender As Object, ByVal e As EventArgs)
    ' simply redirect all unhandled exceptions to the homepage
    Response.Redirect("Default.aspx")
  End Sub

  ''' <summary>
  ''' Session end event handler.
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  Public Sub Session_End(ByVal sender As Object, ByVal e As EventArgs)
  End Sub

  ''' <summary>
  ''' Application end event handler.
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  Public Sub Application_End(ByVal sender As Object, ByVal e As EventArgs)
  End Sub

End Class
