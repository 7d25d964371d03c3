Imports System.IO

''' <summary>
''' The main window: takes the blog and the months to export, runs the converter and shows its
''' messages. The converter calls the public members below late bound.
''' </summary>
Public Class ZenmeRel

    ' True while a run goes on; Cancel sets it to False and the converter stops at its next check
    Public Property IsExec As Boolean = False

    Public Sub New()
        InitializeComponent()
        txtDownloadDir.Text = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "ZenmeRel")
    End Sub

    Public Function GetBaseUrl() As String
        Return txtBaseUrl.Text
    End Function

    ''' <summary>
    ''' The download folder with a trailing directory separator.
    ''' </summary>
    Public Function GetDownloadDir() As String
        Dim dir As String = txtDownloadDir.Text.Trim()
        If Not dir.EndsWith(Path.DirectorySeparatorChar) Then
            dir &= Path.DirectorySeparatorChar
        End If
        Return dir
    End Function

    Public Function GetEncode() As String
        Return txtEncode.Text
    End Function

    Public Sub ShowTextBoxMessage(ByVal msg As String)
        txtMessage.AppendText(msg & Environment.NewLine)
    End Sub

    Private Sub CheckInput()
        If txtBaseUrl.Text.Trim() = "" Then
            Throw New FormInputException("Enter the base URL.")
        End If
        If txtBlogAccount.Text.Trim() = "" Then
            Throw New FormInputException("Enter the blog account.")
        End If
        If txtDownloadDir.Text.Trim() = "" Then
            Throw New FormInputException("Enter the download folder.")
        End If
        If dtpFromMonth.Value.ToString("yyyyMM") > dtpToMonth.Value.ToString("yyyyMM") Then
            Throw New FormInputException("The from-month is after the to-month.")
        End If
    End Sub

    Private Sub btnExecute_Click(sender As Object, e As EventArgs) Handles btnExecute.Click
        Try
            CheckInput()
            IsExec = True
            btnExecute.Enabled = False
            Directory.CreateDirectory(GetDownloadDir() & ClassXMLConverter.downloadTempPrefix)

            Dim converter As New ClassAmebaBlogConverter
            converter.SetForm(Me)
            Dim exportFile As String = converter.Execute(GetBaseUrl(), txtBlogAccount.Text, dtpFromMonth.Value, dtpToMonth.Value, chkTest.Checked)
            ShowTextBoxMessage("Finished. " & exportFile)
        Catch ex As FormInputException
            ShowTextBoxMessage(ex.Message)
        Catch ex As CancelException
            ShowTextBoxMessage("Canceled.")
        Catch ex As Exception
            ShowTextBoxMessage("ERROR occurred.:" & ex.Message)
        Finally
            IsExec = False
            btnExecute.Enabled = True
        End Try
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        IsExec = False
    End Sub

End Class
