''' <summary>
''' On each load, shows the session's Error value in the lblError label.
''' </summary>
Public Class ErrorPage
    Inherits System.Web.UI.Page
    Protected lblError As System.Web.UI.WebControls.Label

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        lblError.Text = Session("Error")
    End Sub
End Class
