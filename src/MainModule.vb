' Fills a MainForm from command-line arguments and runs it as the application's window. With the
' "-file" switch the form's fields come from an XML error file; with "-error" only the message is
' set.
Imports System.Xml.Linq
Imports System.Windows.Forms

Module MainModule

    <STAThread()>
    Sub Main(ByVal args As String())
        ' With fewer than two arguments, Main returns without showing any form.
        If args.Count < 2 Then
        Else
            '[-file|-error] (filename|message)

            Dim mf As New MainForm

            Select Case args(0)
                Case "-file"
                    ' Each child read below must exist under the root Error element, because
                    ' Element returns Nothing for a missing one and .Value then throws.
                    Dim xdocError As XDocument = XDocument.Load(args(1))

                    With mf
                        .ExceptionMessage = xdocError.Element("Error").Element("Message").Value
                        .InnerException = xdocError.Element("Error").Element("InnerException").Value
                        .Screenshot = xdocError.Element("Error").Element("Screenshot").Value
                        .ConnectionString = xdocError.Element("Error").Element("ConnectionString").Value
                        ' Val reads only leading numeric characters, so text like "abc" gives 0.
                        .CurrentUserID = Val(xdocError.Element("Error").Element("UserID").Value)
                        .CurrentPass = Val(xdocError.Element("Error").Element("Pass").Value)
                        .StackTrace = xdocError.Element("Error").Element("StackTrace").Value
                    End With

                Case "-error"
                    mf.ExceptionMessage = args(1)
                ' Any other switch still shows the form, with no properties set.
                Case Else

            End Select

            ' Blocks until the form closes, then Main ends.
            Application.Run(mf)
        End If

    End Sub


End Module
