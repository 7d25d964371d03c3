Imports System.IO

Public Class ProgramTests

    <Fact>
    Public Sub Start_OpensTheMainWindowAndKeepsRunning()
        Dim dir As String = AppDomain.CurrentDomain.BaseDirectory
        ' The program runs under mono from the test output folder, where ZenmeRel.exe is expected
        ' to be.
        Using program As Process = Process.Start(New ProcessStartInfo("mono", "ZenmeRel.exe") With {.WorkingDirectory = dir, .UseShellExecute = False})
            Try
                ' WaitForExit returns False if the process is still alive after 5 seconds, which
                ' is the passing case; Finally then kills it.
                Assert.False(program.WaitForExit(5000), "the program ended at its start")
            Finally
                program.Kill()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub DisplayXmlPerseValue_PrintsTheElementTree()
        Dim file As String = Path.GetTempFileName()
        IO.File.WriteAllText(file, "<root a=""1""><item>text</item><empty /></root>")
        Dim output As New StringWriter
        Dim console As TextWriter = System.Console.Out
        ' Console output is captured in a StringWriter, then restored and the temporary file
        ' deleted even if the call fails.
        System.Console.SetOut(output)
        Try
            Call New ClassXMLConverter().DisplayXmlPerseValue(file, "utf-8")
        Finally
            System.Console.SetOut(console)
            IO.File.Delete(file)
        End Try
        ' Line ends are normalized to LF, so the check does not depend on the platform's NewLine.
        Assert.Equal("root a<1> " & vbLf & "item" & vbLf & vbTab & "#text<text>" & vbLf & vbTab & "empty<>" & vbLf,
                     output.ToString().Replace(vbCrLf, vbLf))
    End Sub
End Class
