''' <summary>
''' Log > View Conversion Log: lists the ConversionLog rows of the destination database that
''' frmMain names through ServerName and DatabaseName.
''' </summary>
Public Class frmLog
    Inherits Form

    Friend WithEvents grdLog As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False}

    Public Property ServerName As String
    Public Property DatabaseName As String

    Public Sub New()
        Text = "Conversion Log"
        ClientSize = New Size(800, 450)
        StartPosition = FormStartPosition.CenterParent
        Controls.Add(grdLog)
    End Sub

    Private Sub frmLog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim dt As New DataTable
        Dim connString As String = Replace(Replace(GlobalMethods.SQLCLIENT_CONSTR, "[database]", DatabaseName), "[server]", ServerName)
        Using da As New SqlClient.SqlDataAdapter("SELECT * FROM ConversionLog", connString)
            da.Fill(dt)
        End Using
        grdLog.DataSource = dt
    End Sub
End Class
