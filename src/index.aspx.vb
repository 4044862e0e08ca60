''' <summary>
''' Logs a member in: the click handler counts userinfo rows matching both typed values through a
''' parameterised query. On a match it stores the name in the session and redirects to
''' user_center.aspx, otherwise it shows the error in msg.
''' </summary>
Public Class index
    Inherits System.Web.UI.Page
    Protected WithEvents username As System.Web.UI.WebControls.TextBox
    Protected WithEvents userpass As System.Web.UI.WebControls.TextBox
    Protected WithEvents loginbt As System.Web.UI.WebControls.Button
    Protected WithEvents msg As System.Web.UI.WebControls.Label

    Private Sub loginbt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles loginbt.Click
        '用户名和密码都对上 userinfo 中的一行才算登陆成功
        Dim found As Integer
        Using objConn As New SqlClient.SqlConnection(sqlstring)
            Dim objCmd As New SqlClient.SqlCommand("SELECT COUNT(*) FROM [userinfo] WHERE [username] = @username AND [userpass] = @userpass", objConn)
            objCmd.Parameters.AddWithValue("@username", username.Text)
            objCmd.Parameters.AddWithValue("@userpass", userpass.Text)
            objConn.Open()
            ' The count arrives as an Object and is converted on assignment to found, so no
            ' matching row gives 0 and the error branch.
            found = objCmd.ExecuteScalar()
        End Using
        If found > 0 Then
            Session("username") = username.Text
            Session("passid") = username.Text
            Response.Redirect("user_center.aspx")
        Else
            msg.Text = "用户名或密码不正确！"
        End If
    End Sub
End Class
