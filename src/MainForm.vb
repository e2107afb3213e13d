''' <summary>
''' Shows an error report as rows of captions beside read-only text boxes, followed by a screenshot
''' loaded from a file path. The caller sets the properties before the form loads, and the Load
''' handler then builds the whole layout from them.
''' </summary>
Public Class MainForm
    Inherits Form

    Public Property ExceptionMessage As String
    Public Property InnerException As String
    Public Property Screenshot As String
    Public Property ConnectionString As String
    Public Property StackTrace As String
    Public Property CurrentUserID As Integer
    Public Property CurrentPass As Integer

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Text = "Error report"
        Size = New Size(640, 720)
        ' Two columns make each caption and its box fill one row, so the order of the calls below
        ' sets the row order.
        Dim table As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2, .AutoScroll = True}
        AddField(table, "Message", ExceptionMessage, 60)
        AddField(table, "Inner exception", InnerException, 60)
        AddField(table, "Stack trace", StackTrace, 120)
        ' The Integer is turned into text on the way into AddField, so an unset ID shows "0".
        AddField(table, "User ID", CurrentUserID, 20)
        AddField(table, "Pass", CurrentPass, 20)
        AddField(table, "Connection string", ConnectionString, 20)
        table.Controls.Add(New Label With {.Text = "Screenshot", .AutoSize = True})
        ' WaitOnLoad is set before ImageLocation, so the file loads at once. A path of Nothing
        ' loads no image.
        table.Controls.Add(New PictureBox With {.WaitOnLoad = True, .ImageLocation = Screenshot,
                                                .SizeMode = PictureBoxSizeMode.Zoom, .Size = New Size(480, 270)})
        Controls.Add(table)
    End Sub

    ''' <summary>
    ''' Adds one caption and one box, and the box's height is given in pixels.
    ''' </summary>
    Private Sub AddField(ByVal table As TableLayoutPanel, ByVal caption As String, ByVal value As String, ByVal height As Integer)
        table.Controls.Add(New Label With {.Text = caption, .AutoSize = True})
        table.Controls.Add(New TextBox With {.Text = value, .ReadOnly = True, .Multiline = True,
                                             .ScrollBars = ScrollBars.Vertical, .Width = 480, .Height = height})
    End Sub

End Class
