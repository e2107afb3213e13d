Imports System.IO
Imports System.Threading

Public Class MainModuleTests

    ''' <summary>
    ''' Holds the text box values joined by "|". It stays Nothing if no window was ever read.
    ''' </summary>
    Private shown As String
    Private picture As Drawing.Image

    ' Reads the fields and the screenshot the window shows once it is idle, then closes it.
    Private Sub ReadWindow(ByVal sender As Object, ByVal e As EventArgs)
        ' Idle is raised again and again, so the window is read only once.
        If shown IsNot Nothing Then Return
        ' The form's first control is the layout table that holds every field.
        Dim fields As Control.ControlCollection = Application.OpenForms(0).Controls(0).Controls
        ' Values come in row order: message, inner exception, stack trace, user ID, pass and
        ' connection string.
        shown = String.Join("|", From box In fields.OfType(Of TextBox)() Select box.Text)
        picture = fields.OfType(Of PictureBox)().Single().Image
        Application.OpenForms(0).Close()
    End Sub

    ' Starts the program through its own Sub Main, as a command line does.
    Private Sub Run(ByVal ParamArray args As String())
        ' Windows Forms needs an STA thread, and Idle is raised per thread, so the handler is
        ' attached on the thread that runs the program.
        Dim ui As New Thread(Sub()
                                 AddHandler Application.Idle, AddressOf ReadWindow
                                 ' Sub Main is Shared, so there is no instance. The argument array
                                 ' is passed as its single parameter.
                                 GetType(MelroBex.MainForm).Assembly.EntryPoint.Invoke(Nothing, {args})
                             End Sub)
        ui.SetApartmentState(ApartmentState.STA)
        ui.Start()
        ' Join returns only after Sub Main does, that is, once the window has closed.
        ui.Join()
    End Sub

    <Fact>
    Public Sub FileShowsTheWholeReport()
        Dim image As String = Path.GetTempFileName()
        Using bmp As New Drawing.Bitmap(8, 4)
            bmp.Save(image, Drawing.Imaging.ImageFormat.Png)
        End Using
        Dim report As String = Path.GetTempFileName()
        File.WriteAllText(report, "<Error><Message>Boom</Message><InnerException>Inner</InnerException>" &
                          "<Screenshot>" & image & "</Screenshot><ConnectionString>Data Source=db</ConnectionString>" &
                          "<UserID>42</UserID><Pass>abc</Pass><StackTrace>at Save()</StackTrace></Error>")

        Run("-file", report)

        ' The report's Pass is "abc", yet the box shows 0.
        Assert.Equal("Boom|Inner|at Save()|42|0|Data Source=db", shown)
        ' A width of 8 matches the saved bitmap, so the screenshot file was loaded.
        Assert.Equal(8, picture.Width)
    End Sub

    <Fact>
    Public Sub ErrorShowsTheMessage()
        Run("-error", "Disk full")
        Assert.Equal("Disk full|||0|0|", shown)
    End Sub

    <Fact>
    Public Sub OtherSwitchOpensAnEmptyWindow()
        Run("-other", "x")
        Assert.Equal("|||0|0|", shown)
        Assert.Null(picture)
    End Sub

    <Fact>
    Public Sub FewerThanTwoArgumentsOpenNoWindow()
        ' Neither run opens a window, so Idle never reaches ReadWindow.
        Run("-error")
        Run()
        Assert.Null(shown)
    End Sub

End Class
