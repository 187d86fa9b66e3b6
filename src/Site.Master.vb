' Master page that, on every load, titles the hosting page with a fixed name plus the running
' assembly's version.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class Site
    Inherits System.Web.UI.MasterPage

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Page.Title = String.Format("Nordvale Software - Crono WEB ({0})", System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString())
    End Sub

End Class
