Imports System.Net
Imports System.IO
Imports System.IO.Compression
Imports System.Xml
Imports System.Text
Imports System.Threading
Imports System.Web.Script.Serialization

Public Class ClassXMLConverter
    '一時ファイルディレクトリ
    Public Const downloadTempPrefix = ".temp"
    ''' <summary>
    ''' Path to the HtmlCleaner jar that DownloadXmlFile runs through "java -jar". It is relative,
    ''' so it resolves against the process's current directory, not the executable's folder.
    ''' </summary>
    Public Const java_htmlcleaner = "./htmlcleaner-2.2-all/htmlcleaner-2.2.jar"
    ''' <summary>
    ''' These options are concatenated straight between the incharset value and "dest=". Their
    ''' leading and trailing spaces are what keep those arguments apart on the command line.
    ''' </summary>
    Public Const java_htmlcleaner_opt As String = " outcharset=utf-8 namespacesaware=false useEmptyElementTags=false useCdata=false "

    ' メッセージを登録するためのフォーム
    Public _parentObject As Object
    ''' <summary>
    ''' _parentObject is typed Object, so ShowTextBoxMessage, GetDownloadDir, GetEncode and
    ''' GetBaseUrl are late-bound calls on it. Whatever is passed to New or SetForm must expose
    ''' those members, or the call fails at run time.
    ''' </summary>
    Public _parentForm As Form


    'HTTP UserAgent
    Private Const _UserAgent = "Mozilla/4.0 (compatible; MSIE 8.0; Windows NT 6.1; Trident/4.0)"
    'ダウンロードエラー時にリトライする回数
    Private Const _iMaxDownRetryCount As UInt32 = 3

    ''' <summary>
    ''' Set by Open and cleared by Close. GetRootNode and the other document helpers rely on Open
    ''' having been called first.
    ''' </summary>
    Private _xmlDoc As System.Xml.XmlDocument
    Private _reader As System.IO.StreamReader

    ''' <summary>
    ''' Leaves _parentObject as Nothing. SetForm must be called before any method that logs messages
    ''' or builds temp paths.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(f As Form)
        _parentForm = f
        _parentObject = f
    End Sub
    Public Sub SetForm(f As Form)
        _parentForm = f
        _parentObject = f
    End Sub

    '################################################################################
    ' 関数名 ： ShowTextBoxMessage
    ' 処理内容 ：
    '################################################################################
    Protected Sub ShowTextBoxMessage(ByVal msg As String)
        ' Every progress and retry line from the download methods goes through this one late-bound
        ' call.
        _parentObject.ShowTextBoxMessage(msg)
    End Sub

    Protected Function GetDownloadDir() As String
        Return _parentObject.GetDownloadDir()
    End Function

    Protected Function GetEncode() As String
        Return _parentObject.GetEncode()
    End Function

    '################################################################################
    ' 関数名 ： DownloadXmlFile
    ' 処理内容 ： html Cleanerで整形して出力
    '################################################################################
    Protected Function DownloadXmlFile(url As String, Optional encoding As String = "", Optional ByVal retry As UInt32 = 0) As String
        ' A fresh random name is drawn on each attempt, so a retry never collides with a partial
        ' file from an earlier try.
        Dim randomFileName As String = System.IO.Path.GetRandomFileName()
        Dim downloadFileName As String
        ' The prefix is appended directly to whatever GetDownloadDir returns. For example,
        ' "D:\work\" gives "D:\work\.temp\<random>", and the result has no extension.
        Dim short_xmlFileName As String = GetDownloadDir() & downloadTempPrefix & "\" & randomFileName
        ' The encoding resolved here is passed into the recursive retries, so GetEncode is
        ' consulted only on the first attempt.
        If encoding = "" Then
            encoding = GetEncode()

        End If

        ' Double quotes in the source become %22 so the src argument stays one quoted token.
        ' DownloadXmlFile3 and DownloadXmlFile2 pass a local file path here rather than a URL.
        Dim cmdString As String = "java -jar " & java_htmlcleaner & " src=""" & url.Replace("""", "%22") & """ incharset=" & encoding & java_htmlcleaner_opt & "dest=""" & short_xmlFileName & """"

        Try
            ' With Wait set to True, Shell blocks until java exits. Success is judged only by
            ' whether the dest file now exists, not by any exit code.
            Shell(cmdString, AppWinStyle.Hide, True)
            If Not File.Exists(short_xmlFileName) Then
                ' The counter is raised before the limit check. Starting from 0, failures go 1
                ' (retry), 2 (retry), 3 (give up), which is three runs in all.
                retry += 1
                ShowTextBoxMessage("    --> NotAccess! ReTry(" & retry & ") " & url & " (" & encoding & ")")
                If retry < _iMaxDownRetryCount Then
                    ' The loop runs 8*retry+1 times at 800 ms each. Retry 1 waits about 7.2 s and
                    ' retry 2 about 13.6 s, and DoEvents keeps the form responsive meanwhile.
                    For sleepInterval As Integer = 0 To 8 * retry
                        Threading.Thread.Sleep(800)
                        Windows.Forms.Application.DoEvents()
                    Next
                    ' The nested call's result, a path or Nothing, replaces this attempt's path.
                    short_xmlFileName = DownloadXmlFile(url, encoding, retry)
                Else
                    short_xmlFileName = Nothing
                End If
            End If
        Catch ex As System.Exception
            ' Here the check comes before the increment, so exceptions at retry 0, 1 and 2 each
            ' recurse and only an exception at retry 3 stops. The message shows the pre-increment
            ' count.
            If retry < _iMaxDownRetryCount Then
                ShowTextBoxMessage("    --> NotAccess! ReTry(" & retry & ") " & url & " (" & encoding & ") : " & ex.Message)
                retry += 1
                For sleepInterval As Integer = 0 To 8 * retry
                    Threading.Thread.Sleep(800)
                    Windows.Forms.Application.DoEvents()
                Next
                short_xmlFileName = DownloadXmlFile(url, encoding, retry)
            Else
                ' On final failure the full command line is logged, which shows the exact src,
                ' incharset and dest used.
                ShowTextBoxMessage("Error : htmlcleaner(" & cmdString & ") [" & ex.Message & "]")
                short_xmlFileName = Nothing
            End If
        End Try
        ' Returns the cleaned output path, or Nothing once retries are exhausted.
        Return short_xmlFileName
    End Function

    ''' <summary>
    ''' encoding is ByRef and is overwritten only when a response carries a charset. Nested retry
    ''' calls receive the same reference, so a charset found on a later attempt reaches the original
    ''' caller.
    ''' </summary>
    Protected Function UrlToFile(url As String, ByRef encoding As String, Optional ByVal retry As UInt32 = 0) As String
        Dim randomFileName As String = System.IO.Path.GetRandomFileName()
        Dim outputFileName As String = GetDownloadDir() & downloadTempPrefix & "\" & randomFileName
        ' status starts as "OK" and gets the content type appended, or is replaced by the last
        ' exception message. It is logged in Finally for every attempt.
        Dim status As String = "OK"
        Dim resEncoding As String = Nothing
        Dim contentType As String = Nothing
        Dim result As String = Nothing
        Try
            ' The implicit cast expects an HttpWebRequest. A scheme that yields another request
            ' type throws there, and the general Catch below handles it.
            Dim req As HttpWebRequest = WebRequest.Create(New Uri(url))
            req.UserAgent = _UserAgent
            ' NoCacheNoStore forces every attempt to fetch from the server instead of a local
            ' cache.
            req.CachePolicy = New System.Net.Cache.RequestCachePolicy(System.Net.Cache.RequestCacheLevel.NoCacheNoStore)
            ' The Referer header comes from the parent object's GetBaseUrl.
            req.Referer = _parentObject.GetBaseUrl()
            ' For HTTP error statuses GetResponse throws WebException, so those land in the
            ' WebException handler and are retried.
            Using res As HttpWebResponse = req.GetResponse()
                contentType = res.ContentType
                status = status & "(" & contentType & ")"
                If res.ContentType IsNot Nothing Then
                    Dim ct As String = res.ContentType
                    ' The search is case-sensitive. Everything after "charset=" is taken and
                    ' upper-cased, so "text/html; charset=euc-jp" yields "EUC-JP", and any text
                    ' after the charset value is kept with it.
                    If ct.IndexOf("charset=") >= 0 Then
                        Dim pos As Integer = ct.IndexOf("charset=") + 8
                        resEncoding = ct.Substring(pos).ToUpper()
                    End If
                End If
                Using resStream As Stream = res.GetResponseStream()
                    Using fs As New FileStream(outputFileName, FileMode.Create, FileAccess.Write)
                        ' A VB array bound of 1024 gives 1025 bytes. Read may return fewer bytes,
                        ' and only readSize of them are written.
                        Dim buf(1024) As Byte
                        Dim readSize As Integer = 0
                        ' The final zero-length read also calls Write with count 0, which writes
                        ' nothing before the loop ends.
                        Do
                            readSize = resStream.Read(buf, 0, buf.Length)
                            fs.Write(buf, 0, readSize)
                        Loop While readSize <> 0
                    End Using
                End Using
            End Using
            If Not File.Exists(outputFileName) Then
                ShowTextBoxMessage("    --> NotAccess! ReTry(" & retry & ") " & url)
                retry += 1
                If retry < _iMaxDownRetryCount Then
                    For sleepInterval As Integer = 0 To 8 * retry
                        Threading.Thread.Sleep(800)
                        Windows.Forms.Application.DoEvents()
                    Next
                    result = UrlToFile(url, encoding, retry)
                End If
            Else
                ' The caller receives the raw downloaded bytes, unconverted and without an
                ' extension.
                result = outputFileName
            End If
        Catch ex As WebException
            ' The counter rises before the check, so starting from 0 there are three attempts in
            ' all. After the last one, result stays Nothing and the error text becomes the logged
            ' status.
            retry += 1
            ShowTextBoxMessage("    --> NotAccess! ReTry(" & retry & ") " & url & " : " & ex.Message)
            If retry < _iMaxDownRetryCount Then
                For sleepInterval As Integer = 0 To 8 * retry
                    Threading.Thread.Sleep(800)
                    Windows.Forms.Application.DoEvents()
                Next
                result = UrlToFile(url, encoding, retry)
            Else
                status = ex.Message
            End If
        Catch ex As System.Exception
            retry += 1
            ShowTextBoxMessage("    --> NotAccess! ReTry(" & retry & ") " & url & " : " & ex.Message)
            If retry < _iMaxDownRetryCount Then
                For sleepInterval As Integer = 0 To 8 * retry
                    Threading.Thread.Sleep(800)
                    Windows.Forms.Application.DoEvents()
                Next
                result = UrlToFile(url, encoding, retry)
            Else
                status = ex.Message
            End If
        Finally
            ' Finally runs for each nested attempt too, so inner attempts log their status before
            ' the outer one does.
            ShowTextBoxMessage("   --> DownloadHtmlFile. " & url & " [" & status & "]")
        End Try
        ' If this attempt failed and a retry succeeded, resEncoding is still Nothing here. The
        ' value the nested call wrote through ByRef is therefore kept.
        If resEncoding IsNot Nothing Then
            encoding = resEncoding
        End If
        Return result
    End Function

    Protected Function DownloadXmlFile3(url As String, Optional ByVal retry As UInt32 = 0) As String
        Dim short_embeddedXmlFileName As String
        Dim short_xmlFileName As String
        Dim encoding As String = Nothing
        ' The pipeline is: raw fetch, convert to UTF-8 with a .xml name, StripData, then
        ' HtmlCleaner on the local file. File.Exists returns False for Nothing, so a failed fetch
        ' ends in Return Nothing.
        short_embeddedXmlFileName = UrlToFile(url, encoding, 0)
        If File.Exists(short_embeddedXmlFileName) Then
            ' Without a charset header, ConvertTo_UTF_8 sniffs the encoding from the file's first
            ' line.
            If encoding Is Nothing Then
                short_xmlFileName = ConvertTo_UTF_8(short_embeddedXmlFileName)
            ElseIf encoding.ToUpper() <> "UTF-8" Then
                short_xmlFileName = ConvertTo_UTF_8(short_embeddedXmlFileName, encoding)
            Else
                ' The UTF-8 case is only renamed, because StripData derives its output name by
                ' replacing ".xml" and needs that suffix.
                short_xmlFileName = short_embeddedXmlFileName & ".xml"
                File.Move(short_embeddedXmlFileName, short_xmlFileName)
            End If

            short_xmlFileName = StripData(short_xmlFileName)

            ' The intermediate file's path is kept so it can be deleted once the cleaner has read
            ' it.
            Dim downOrgFileName As String = short_xmlFileName.Replace("\", "/")
            ' Download the XML file using HtmlCleaner
            short_xmlFileName = DownloadXmlFile(short_xmlFileName, "utf-8")
            ' Only the intermediate is removed. The cleaner's output file stays for the caller to
            ' use.
            File.Delete(downOrgFileName)

            Return short_xmlFileName
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' This is the same conversion pipeline as DownloadXmlFile3, but with no retry and no header
    ''' charset: the encoding is always sniffed from the first line.
    ''' </summary>
    Protected Function DownloadXmlFile2(url As String) As String
        Dim short_xmlFileName As String
        ' ランダムな名前でテンポラリファイルを作成
        Dim randomFileName As String = System.IO.Path.GetRandomFileName()
        Dim outputFileName As String = GetDownloadDir() & downloadTempPrefix & "\" & randomFileName

        ' post から XMLをダウンロードする
        Dim wc As New WebClient

        ' Any download exception propagates to the caller, and the temp file name is then lost.
        wc.DownloadFile(url, outputFileName)
        wc.Dispose()

        ' ファイルを EUC-JP から UTF-8 にコンバート
        short_xmlFileName = ConvertTo_UTF_8(outputFileName)

        short_xmlFileName = StripData(short_xmlFileName)

        Dim downOrgFileName As String = short_xmlFileName.Replace("\", "/")
        ' Download the XML file using HtmlCleaner
        short_xmlFileName = DownloadXmlFile(short_xmlFileName)
        File.Delete(downOrgFileName)

        Return short_xmlFileName
    End Function

    ''' <summary>DOCTYPE行を除き、&amp;nbsp;を全角空白に置き換える
    ''' </summary>
    ''' <param name="strFileName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function StripData(ByVal strFileName As String) As String
        Dim strTempName As String
        ' Every ".xml" in the path is replaced, so "a.b.xml" becomes "a.b_1.xml". Callers pass
        ' names ending in .xml so the output differs from the input.
        strTempName = strFileName.Replace(".xml", "_1.xml")

        Dim sr As New StreamReader(strFileName, System.Text.Encoding.GetEncoding("utf-8"))
        Dim sw As New StreamWriter(strTempName, False, System.Text.Encoding.GetEncoding("utf-8"))

        Dim line As String
        line = sr.ReadLine()
        Do Until line Is Nothing
            ' Only lines where "<!DOCTYPE" starts at column 0 are dropped. A DOCTYPE preceded by
            ' spaces is written through unchanged.
            If line.IndexOf("<!DOCTYPE") <> 0 Then
                If line.IndexOf("&nbsp;") <> -1 Then
                    ' Entities become the full-width space. The "&amp;nbsp;" replacement only
                    ' happens on lines that also contain a bare "&nbsp;", because of the enclosing
                    ' check.
                    line = line.Replace("&nbsp;", "　")
                    line = line.Replace("&amp;nbsp;", "　")
                End If
                ' write the data of one line to the stream.
                sw.WriteLine(line)
            End If
            line = sr.ReadLine()
        Loop
        ' Both streams are closed before the delete, since an open reader would keep the source
        ' file locked.
        sr.Close()
        sw.Close()
        System.IO.File.Delete(strFileName)

        Return strTempName
    End Function

    ''' <summary>テキストファイルをUTF-8形式で書き直す
    ''' </summary>
    ''' <param name="strFileName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ConvertTo_UTF_8(ByVal strFileName As String, Optional ByVal sEncoding As String = Nothing) As String

        ' The output name is always the input name plus ".xml", whichever branch runs.
        Dim outputFile As String = strFileName & ".xml"
        Dim encoding As String
        ' Sniffing reads the first line with the reader's default decoding and upper-cases it. A
        ' declaration naming Shift_JIS therefore selects the Shift_JIS branch, and an empty file
        ' yields "", which falls to the EUC-JP branch.
        If IsNothing(sEncoding) Then
            ' first line of the file contains character set information
            Dim sr_t As New StreamReader(strFileName)
            ' retain the original file's encoding
            encoding = If(sr_t.ReadLine(), "").ToUpper()

            sr_t.Close()
        Else
            encoding = sEncoding
        End If

        ' A match anywhere in the value or sniffed line counts, and the file is only renamed, not
        ' re-encoded.
        If encoding.IndexOf("UTF-8") <> -1 Then
            File.Move(strFileName, outputFile)
        ElseIf encoding.IndexOf("Windows-31J", StringComparison.OrdinalIgnoreCase) <> -1 OrElse encoding.IndexOf("Shift_JIS", StringComparison.OrdinalIgnoreCase) <> -1 Then
            Dim sr As New StreamReader(strFileName, System.Text.Encoding.GetEncoding("shift_jis"))
            Dim sw As New StreamWriter(outputFile, False, System.Text.Encoding.GetEncoding("utf-8"))
            Dim line As String = sr.ReadLine()
            Do Until line Is Nothing
                ' Only a declaration written exactly with encoding "SHIFT-JIS" is rewritten. Any
                ' other spelling passes through unchanged into the UTF-8 file.
                line = line.Replace("<?xml version=""1.0"" encoding=""SHIFT-JIS""?>", "<?xml version=""1.0"" encoding=""UTF-8""?>")
                line = line.Replace("charset=euc-jp", "charset=utf-8")
                ' write the data of one line to the stream.
                sw.WriteLine(line)
                line = sr.ReadLine()
            Loop
            sr.Close()
            sw.Close()
            System.IO.File.Delete(strFileName)
        Else
            ' Every encoding not matched above, including unknown or empty ones, is decoded as
            ' EUC-JP.
            Dim sr As New StreamReader(strFileName, System.Text.Encoding.GetEncoding("euc-jp"))
            Dim sw As New StreamWriter(outputFile, False, System.Text.Encoding.GetEncoding("utf-8"))
            Dim line As String = sr.ReadLine()
            Do Until line Is Nothing
                line = line.Replace("<?xml version=""1.0"" encoding=""EUC-JP""?>", "<?xml version=""1.0"" encoding=""UTF-8""?>")
                line = line.Replace("charset=euc-jp", "charset=utf-8")
                ' write the data of one line to the stream.
                sw.WriteLine(line)
                line = sr.ReadLine()
            Loop
            sr.Close()
            sw.Close()
            System.IO.File.Delete(strFileName)
        End If
        Return outputFile
    End Function

    ''' <summary>
    ''' The reader stays open after loading and is released only by Close.
    ''' </summary>
    Protected Sub Open(ByVal xmlFile As String)
        ' create an instance of the XmlDocument Class
        _xmlDoc = New XmlDocument()

        ' Load the xml file into the XmlDocument
        _reader = New StreamReader(xmlFile)
        ' Load reads through _reader using StreamReader's default encoding detection, which suits
        ' the UTF-8 files the pipeline produces.
        _xmlDoc.Load(_reader)
    End Sub

    ''' <summary>
    ''' Can be called repeatedly or without a prior Open, because the reader is closed only when
    ''' present.
    ''' </summary>
    Public Overridable Sub Close()
        If Not IsNothing(_reader) Then
            _reader.Close()
        End If
        _reader = Nothing
        _xmlDoc = Nothing
    End Sub

    ''' <summary>
    ''' Throws if Open has not been called, because _xmlDoc is Nothing until then.
    ''' </summary>
    Protected Function GetRootNode() As XmlNode
        Return _xmlDoc.DocumentElement
    End Function

    ''' <summary>
    ''' This is a depth-first, pre-order search that returns the first node passing
    ''' IsExistAttribute. Reassigning the ByVal node parameter does not affect the caller.
    ''' </summary>
    Protected Function GetNode(ByVal node As XmlNode, ByVal ownerElementName As String, ByVal attrName As String, ByVal attrValue As String) As XmlNode
        Dim result As XmlNode = Nothing
        If Not IsNothing(node) Then
            If IsExistAttribute(node, ownerElementName, attrName, attrValue) Then
                result = node
            ElseIf node.HasChildNodes Then
                node = node.FirstChild
                Do While Not IsNothing(node)
                    Dim result_t = GetNode(node, ownerElementName, attrName, attrValue)
                    If IsNothing(result_t) Then
                        node = node.NextSibling
                    Else
                        result = result_t
                        Exit Do
                    End If
                Loop
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' Uses the same search order as GetNode, but the first match has its children and attributes
    ''' cleared by RemoveAll and is returned. Later matches are untouched.
    ''' </summary>
    Protected Function RemoveTagAttribute(ByVal node As XmlNode, ByVal ownerElementName As String, ByVal attrName As String, ByVal attrValue As String) As XmlNode
        Dim result As XmlNode = Nothing
        If Not IsNothing(node) Then
            If IsExistAttribute(node, ownerElementName, attrName, attrValue) Then
                node.RemoveAll()
                result = node
            ElseIf node.HasChildNodes Then
                node = node.FirstChild
                Do While Not IsNothing(node)
                    Dim result_t = RemoveTagAttribute(node, ownerElementName, attrName, attrValue)
                    If IsNothing(result_t) Then
                        node = node.NextSibling
                    Else
                        result = result_t
                        Exit Do
                    End If
                Loop
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' A node matches only if it is an element that has children, its name equals ownerElementName
    ''' case-sensitively, and GetAttributeNode finds the attribute. Empty elements never match.
    ''' </summary>
    Private Function IsExistAttribute(ByVal node As XmlNode, ByVal ownerElementName As String, ByVal attrName As String, ByVal attrValue As String) As Boolean
        Dim result As Boolean = False
        If node.HasChildNodes AndAlso XmlNodeType.Element = node.NodeType And ownerElementName = node.Name AndAlso GetAttributeNode(node, attrName, attrValue) IsNot Nothing Then
            result = True
        End If
        Return result
    End Function

    ''' <summary>ノード配下の指定されたタグを取得する
    ''' </summary>
    ''' <param name="inNode">対象のノード</param>
    ''' <param name="tag">指定するタグ名</param>
    ''' <returns>取得したノード配列</returns>
    ''' <remarks></remarks>
    Protected Function GetElementsByTagName(ByVal inNode As XmlNode, ByVal tag As String, Optional attrName As String = "", Optional attrValue As String = "") As ArrayList
        ' Returns Nothing both for a null input and when no descendant has the tag. When the
        ' attribute filter rejects every node, it returns an empty list instead.
        If IsNothing(inNode) Then
            Return Nothing
        End If
        ' The cast assumes an element node. Calling this with the document or a text node throws.
        Dim nds As XmlNodeList = DirectCast(inNode, XmlElement).GetElementsByTagName(tag)
        Dim resultAry As ArrayList = Nothing
        If nds.Count > 0 Then
            resultAry = New ArrayList()
            Dim ndd As XmlNode
            For Each ndd In nds
                ' With no filter every element is kept. With only attrName, presence of that
                ' attribute is enough, following GetAttributeNode's rules.
                If attrName = "" And attrValue = "" Then
                    resultAry.Add(ndd)
                ElseIf Not IsNothing(GetAttributeNode(ndd, attrName, attrValue)) Then
                    resultAry.Add(ndd)
                End If
            Next
        End If
        Return resultAry
    End Function

    ''' <summary>属性値が有効な場合に限り一つの属性ノードを返す
    ''' </summary>
    ''' <param name="node">対象のノード</param>
    ''' <param name="attrName">取得しようとする属性の名前</param>
    ''' <param name="attrValue">属性の値</param>
    ''' <returns>属性ノード</returns>
    ''' <remarks></remarks>
    Protected Function GetAttributeNode(ByVal node As XmlNode, ByVal attrName As String, Optional attrValue As String = "") As XmlNode
        ' Returns Nothing for null or non-element nodes. The element itself is returned when it
        ' has no attributes and attrName is empty.
        Dim result As XmlNode = Nothing
        If Not IsNothing(node) AndAlso XmlNodeType.Element = node.NodeType Then
            Dim attributes As XmlNamedNodeMap = node.Attributes
            If attributes.Count = 0 And attrName.Length = 0 Then
                result = node
            Else
                For Each oneNode As XmlNode In attributes
                    ' With a value, the match must be exact. For class, the value is also split on
                    ' single spaces, so class="title main" matches "main".
                    If attrValue.Length > 0 Then
                        If oneNode.Name = attrName And oneNode.Value = attrValue Then
                            result = oneNode
                        ElseIf oneNode.Name = attrName And attrName = "class" And oneNode.Value.Contains(" ") Then
                            For Each attrVal In oneNode.Value.Split(" ")
                                If attrVal = attrValue Then
                                    result = oneNode
                                End If
                            Next
                        End If
                    Else
                        ' Without a value, the attribute only has to exist. The last matching
                        ' attribute in the loop is the one returned.
                        If oneNode.Name = attrName Then
                            result = oneNode
                        End If
                    End If
                Next
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' Returns the value of the last attribute with that exact name, or Nothing if it is absent or
    ''' the node is not an element.
    ''' </summary>
    Protected Function GetAttributeValue(ByVal node As XmlNode, ByVal attrName As String) As String
        Dim result As String = Nothing
        If Not IsNothing(node) AndAlso XmlNodeType.Element = node.NodeType Then
            Dim attributes As XmlNamedNodeMap = node.Attributes

            For Each oneNode As XmlNode In attributes
                If oneNode.Name = attrName Then
                    result = oneNode.Value
                End If
            Next
        End If
        Return result
    End Function

    ''' <summary>ノード配下のHTMLソースデータを取得する
    ''' </summary>
    ''' <param name="node">対象のノード</param>
    ''' <returns>取得したデータ</returns>
    ''' <remarks></remarks>
    Protected Function GetChildNodeValues(ByVal node As XmlNode) As String
        ' Comments are removed throughout the subtree first, and this mutates the loaded document
        ' rather than a copy.
        AutoCleanNode(node)

        ' Trailing br elements are peeled off one at a time, so children text, br, br leave only
        ' the text. A trailing whitespace text node after a br stops the loop.
        Do
            Dim oneNode As XmlNode = node.LastChild
            If oneNode IsNot Nothing AndAlso oneNode.NodeType = XmlNodeType.Element AndAlso oneNode.Name = "br" Then
                node.RemoveChild(oneNode)
            Else
                Exit Do
            End If
        Loop
        Return node.InnerXml
    End Function

    Public Function RemoveTag(ByVal parent As XmlNode, ByVal tagName As String) As XmlNode
        Dim nameArray As ArrayList = GetElementsByTagName(parent, tagName)
        ' When no element with that name exists under parent, parent is returned unchanged.
        If Not IsNothing(nameArray) Then
            For Each oneNode As XmlNode In nameArray
                If parent.HasChildNodes Then
                    For Each node As XmlNode In parent.ChildNodes
                        If node.LocalName = tagName Then
                            parent.RemoveChild(node)
                        Else
                            If node.HasChildNodes Then
                                Dim newNode = RemoveTag(node, tagName)
                                parent.ReplaceChild(newNode, node)
                            End If
                        End If
                    Next
                End If
            Next
        End If
        Return parent
    End Function

    ''' <summary>
    ''' Removes comment nodes at every depth below parent, leaving all other nodes in place.
    ''' </summary>
    Private Sub AutoCleanNode(ByVal parent As XmlNode)
        Dim currentNode As XmlNode = parent.FirstChild
        While Not currentNode Is Nothing
            Dim nextNode As XmlNode
            'フェッチしておく必要がある
            nextNode = currentNode.NextSibling

            ' A removed node loses its siblings, so the next sibling fetched above is what lets
            ' the walk continue past a deleted comment.
            If currentNode.NodeType = XmlNodeType.Comment Then
                parent.RemoveChild(currentNode)
            Else
                AutoCleanNode(currentNode)
            End If
            currentNode = nextNode
        End While
    End Sub

    ''' <summary>
    ''' Returns False only when width and height are both exactly the string "1". "1px", a missing
    ''' attribute or any other size gives True.
    ''' </summary>
    Public Function ChkUseImgTag(ByVal parent As XmlNode)
        Dim sts As Boolean = True
        Dim image_width As String = GetAttributeValue(parent, "width")
        Dim image_height As String = GetAttributeValue(parent, "height")
        If Not IsNothing(image_width) And Not IsNothing(image_height) Then
            If image_width = "1" And image_height = "1" Then
                sts = False
            End If
        End If
        Return sts
    End Function


    ''' <summary>
    ''' Loads the file with the named encoding and prints every node to the console as a diagnostic
    ''' dump.
    ''' </summary>
    Public Sub DisplayXmlPerseValue(xmlFile As String, encode As String)

        ' create an instance of the XmlDocument Class
        Dim xmlDoc = New System.Xml.XmlDocument()
        ' Load the xml file into the XmlDocument
        Using reader As New StreamReader(xmlFile, System.Text.Encoding.GetEncoding(encode))
            xmlDoc.Load(reader)
        End Using

        ' Get the root element and call DisplayTree() to display the tree of
        ' element
        Dim rootNode As XmlNode = xmlDoc.DocumentElement
        DisplayTree(rootNode)
    End Sub

    ''' <summary>
    ''' Walks the whole subtree in pre-order, printing each node via Format.
    ''' </summary>
    Private Sub DisplayTree(ByVal node As XmlNode)
        If Not IsNothing(node) Then
            Format(node)
        End If

        If node.HasChildNodes Then
            node = node.FirstChild
            Do While Not IsNothing(node)
                DisplayTree(node)
                node = node.NextSibling
            Loop
        End If
    End Sub


    ''' <summary>
    ''' Leaf nodes print tab-indented as name&lt;value&gt;, so a text node shows as
    ''' #text&lt;...&gt;. A childless element prints an empty value, because an element's Value is
    ''' Nothing.
    ''' </summary>
    Private Sub Format(ByVal node As XmlNode)
        If Not node.HasChildNodes() Then
            Console.WriteLine(ControlChars.Tab + node.Name + "<" + node.Value + ">")
            Return
        End If
        Console.Write(node.Name)

        If XmlNodeType.Element = node.NodeType Then
            Dim attributes As XmlNamedNodeMap = node.Attributes
            ' Only elements with children reach this point, and each attribute is printed inline
            ' after the element name.
            For Each xnAttribute As XmlNode In attributes
                Console.Write(" " + xnAttribute.Name + "<" + xnAttribute.Value + "> ")
            Next
        End If
        Console.WriteLine()
    End Sub

End Class

#Region "FormInputException"

''' <summary>
''' Exception type that carries only a message and adds nothing beyond the base constructor.
''' </summary>
Public Class FormInputException
    Inherits Exception
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class

#End Region
