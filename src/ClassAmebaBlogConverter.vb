' Collects Ameba blog entries into the base converter's shared _entryList and _content by
' downloading pages as XML and querying them with the inherited node helpers. SetEntryList walks a
' month's archive pages by following each page's next link, and GetEntryUrlByPage adds each entry
' URL once. SetContent opens one entry and CreateMtContent fills title, theme, date, body, images,
' comments and pings. CreateMtContent also returns a comment-page URL, which SetContent follows
' with comment-only passes. GetDownloadImageUrl turns a page link into a direct image URL by
' trying viewer JSON and then four markup patterns. A page must be opened before the helpers read
' GetRootNode and closed afterwards, and long loops check IsExec and throw CancelException to
' stop.
Imports System.Xml
Imports System.Text.RegularExpressions
Imports System.Web.Script.Serialization

Public Class ClassAmebaBlogConverter
    Inherits ClassBlogConverter

    '   削除エントリーやプライベートエントリーも取れるようにする
    Protected Overrides Sub SetEntryList(ByVal baseUrl As String, ByVal blogAccount As String, ByVal month As Date)

        ' Walks the month's archive pages in order; the loop ends when a download yields Nothing,
        ' no next link is found, or the next link repeats the one just followed.
        Dim flgNext As Boolean = True
        ' The month is written as six digits, year then two-digit month, between "/archive1-" and
        ' ".html" after the account name.
        Dim url As String = baseUrl & blogAccount & "/archive1-" & month.ToString("yyyyMM") & ".html"
        Dim beforeUrl As String = ""

        Try
            Do
                ' Checked once per page, so a stop request takes effect between downloads while
                ' the Finally still closes the open document.
                If _parentObject.IsExec = False Then
                    Throw New CancelException()
                End If
                '   「ブログ解析中」をメッセージ表示する
                _parentObject.ShowTextBoxMessage("   --> Analyzed. " & url)

                Dim xmlPath As String = Me.DownloadXmlFile(url, "", 0UI)

                If (Not IsNothing(xmlPath)) Then
                    Me.Open(xmlPath)
                    ' Must follow Open, since it reads the current document through GetRootNode.
                    GetEntryUrlByPage()
                    '   テストの時の動作
                    If (_isTest And _entryList.Count >= 5) Then
                        Exit Do
                    End If

                    ' Read before Close so the next link comes from the page just parsed.
                    url = GetNextPageUrl()
                    ' beforeUrl holds the previously followed next link, so a last page that links
                    ' to itself stops paging instead of looping forever.
                    If (IsNothing(url) Or beforeUrl = url) Then
                        flgNext = False
                    Else
                        beforeUrl = url
                    End If
                    MyBase.Close()
                Else
                    flgNext = False
                End If
                ' Lets the UI process pending messages between page downloads.
                Application.DoEvents()
            Loop While (flgNext = True)
        Catch ex As Exception
            ' Rethrows unchanged, so CancelException and download errors reach the caller after
            ' Finally closes the document.
            Throw
        Finally
            MyBase.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Adds the anchor link from each div.contentTitleArea to _entryList, making relative hrefs
    ''' absolute and skipping duplicates, so overlapping archive pages add nothing twice.
    ''' </summary>
    Private Sub GetEntryUrlByPage()
        Dim elementName As String
        Dim attrName As String
        Dim attrValue As String

        Dim rootNode As XmlNode
        Dim nodeList As ArrayList

        Try
            '   最初に記事のルートタグを探す
            rootNode = GetRootNode()

            elementName = "div"
            attrName = "class"
            attrValue = "contentTitleArea"
            nodeList = GetElementsByTagName(rootNode, elementName, attrName, attrValue)

            If (Not IsNothing(nodeList)) AndAlso nodeList.Count > 0 Then
                For Each contentTitle As Object In nodeList
                    Dim node As XmlNode = GetNode(contentTitle, "a", "href", "")
                    Dim link As String = GetAttributeValue(node, "href")
                    If (link.IndexOf("http://") = -1 And link.IndexOf("https://") = -1) Then
                        ' A relative link loses its first character before the base URL is
                        ' prepended: "/x/entry-1.html" becomes GetBaseUrl() & "x/entry-1.html".
                        link = My.Forms.ZenmeRel.GetBaseUrl() + link.Substring(1, link.Length - 1)
                    End If
                    ' The linear IndexOf check keeps _entryList free of duplicates; in test mode
                    ' the scan stops at five entries, matching the check in SetEntryList.
                    If (_entryList.IndexOf(link)) < 0 Then
                        _entryList.Add(link)
                        '   テストの時の動作
                        If (_isTest And _entryList.Count >= 5) Then
                            Exit For
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            Throw
        Finally
            rootNode = Nothing
            nodeList = Nothing
        End Try
    End Sub

    '   次のページのURLを取得する
    Private Function GetNextPageUrl() As String
        Dim url As String = Nothing
        Dim rootNode As XmlNode
        Dim nodeList As ArrayList
        Dim node As XmlNode

        Try
            '   最初に記事のルートタグを探す
            rootNode = GetRootNode()

            ' Only the first anchor whose class matches "skinSimpleBtn pagingNext" is used; with
            ' none, Nothing is returned and SetEntryList stops paging.
            nodeList = GetElementsByTagName(rootNode, "a", "class", "skinSimpleBtn pagingNext")
            If (nodeList.Count > 0) Then
                For Each node In nodeList
                    url = GetAttributeValue(node, "href")
                    Exit For
                Next
            End If
        Catch ex As Exception
            Throw
        Finally
            rootNode = Nothing
            nodeList = Nothing
            node = Nothing
        End Try
        Return url
    End Function

    ''' <summary>
    ''' Fills _content for one entry: the first pass reads the whole article, then each comment page
    ''' reported by CreateMtContent is opened in comment-only mode until it returns Nothing.
    ''' </summary>
    Protected Overrides Sub SetContent(ByVal url As String)
        ' This download sits outside the Try, so a failure here reaches the caller instead of
        ' being logged.
        Dim xmlPath As String = Me.DownloadXmlFile(url, "", 0UI)

        '   HTML読み込みの例外が発生した場合は回避しOLogの書き込みを行う
        Try
            Me.Open(xmlPath)
            '   進む先のURLを調べる
            Dim nextUrl As String = CreateMtContent(False)
            MyBase.Close()

            '   コメントがページングされていた場合は続きのページも取得する
            Do While (Not IsNothing(nextUrl))
                ' A CancelException thrown here is caught by the Catch below like any other error,
                ' so it ends this entry's paging and is shown as a message instead of propagating.
                If _parentObject.IsExec = False Then
                    Throw New CancelException()
                End If
                xmlPath = Me.DownloadXmlFile(nextUrl, "", 0UI)
                Me.Open(xmlPath)
                nextUrl = CreateMtContent(True)
                MyBase.Close()

                Application.DoEvents()
            Loop

        Catch ex As Exception
            ' Errors are reported with the entry URL and not rethrown, so the method returns
            ' normally with whatever _content already holds.
            _parentObject.ShowTextBoxMessage("ERROR occurred.:" & ex.Message & " URL:" & url)
        Finally
            MyBase.Close()
        End Try
    End Sub

    '   アメブロ専用の記事収集ロジック
    Private Function CreateMtContent(ByVal isOnlyComment As Boolean) As String
        '   アメブロ用 Mtデータの作成
        '   記事を囲むdivのノード
        Dim elementName, attrName, attrValue As String
        '   ノードオブジェクト
        Dim node, rootNode As XmlNode
        Dim nodeList As ArrayList

        '   ベースとなるルートノードを設定
        rootNode = GetRootNode()
        ' The return value is the next comment page URL or Nothing; with isOnlyComment True the
        ' article fields are skipped, so later comment pages add only comments and pings to the
        ' same _content.
        Dim nextCommentPageStartUrl As String = Nothing
        Dim nextUrl As String = Nothing

        Try
            If Not isOnlyComment Then

                ' The author is set from the account box only when the parent is named ZenmeRel;
                ' otherwise it keeps its current value.
                If _parentObject.Name.ToString = "ZenmeRel" Then
                    _content.author = My.Forms.ZenmeRel.txtBlogAccount.Text
                End If

                '   記事タイトルを取得する
                '  <div class="skinArticleHeader">記事タイトル</div>
                elementName = "div"
                attrName = "class"
                attrValue = "skinArticleHeader"
                node = GetNode(rootNode, elementName, attrName, attrValue)
                If (Not IsNothing(node)) Then
                    _content.title = TrimCRLF(node.InnerText)
                End If

                '   テーマの取得
                elementName = "span"
                attrName = "class"
                attrValue = "articleTheme"
                node = GetNode(rootNode, elementName, attrName, attrValue)
                If (Not IsNothing(node)) Then
                    ' テーマから先頭の「テーマ：」を除去する
                    _content.primaryCategory = CutValue(node.InnerText, "テーマ：")
                End If
                ' Runs even when no theme span is found, so the category added is whatever
                ' primaryCategory already held.
                _content.addCategory(_content.primaryCategory)

                '   投稿日付の取得
                elementName = "span"
                attrName = "class"
                attrValue = "articleTime"
                node = GetNode(rootNode, elementName, attrName, attrValue)
                If (Not IsNothing(node)) Then
                    ' Text without the character 月 is taken as the dash-separated numeric form
                    ' with time; text containing it gets the kanji year-month-day pattern, which
                    ' has no time part.
                    Dim dateFormat As String

                    '   投稿日付を取得し、日付Format形式をセットする
                    If node.InnerText.IndexOf("月") = -1 Then
                        dateFormat = "yyyy-MM-dd HH:mm:ss"
                    Else
                        dateFormat = "yyyy年MM月dd日"
                    End If
                    _content.dateFormat = dateFormat
                    ' The raw text is stored unparsed alongside the chosen format.
                    _content.dateValue = node.InnerText

                End If

                '   本文の取得
                '   不要記述の削除処理を行う
                elementName = "div"
                attrName = "class"
                attrValue = "articleText"
                node = GetNode(rootNode, elementName, attrName, attrValue)
                If (Not IsNothing(node)) Then
                    '   不要な箇所を削除する
                    RemoveTagAttribute(node, "ul", "id", "exLinkBtn")
                    RemoveTagAttribute(node, "div", "id", "advertising2")

                    ' The body is read only after the link-button list and the advertising block
                    ' are removed from the node.
                    _content.body = GetChildNodeValues(node)
                End If

                '   エントリー記事直下にsrcを含むImgタグだけは処理は事前に行い、画像テーブルに登録する
                '   画像テーブルに登録するだけで、本文からの除去は行わない
                Dim chkImgList As ArrayList
                ' chkImgListからのリンクがある場合のみ取得する
                Dim chkImgHrefList As New ArrayList
                Dim templateNode, templateHrefNode As XmlNode
                ' Searches the body node found above; every usable image is registered, and those
                ' wrapped directly in an anchor are queued for detail records below.
                chkImgList = GetElementsByTagName(node, "img", "src", "")
                If (Not IsNothing(chkImgList)) Then
                    For Each templateNode In chkImgList
                        '使わない画像ではないことをチェックする
                        If ChkUseImgTag(templateNode) Then
                            Dim link As String = GetAttributeValue(templateNode, "src")
                            '   相対パスを解決する
                            If (link.IndexOf("//") = 0) Then
                                link = "http:" & link
                            End If
                            _content.addImage(link)

                            ' templateNodeのParentNodeがAタグ
                            Dim templateParentNode As XmlNode = templateNode.ParentNode

                            ' Only a direct parent <a> counts; an image nested deeper inside a
                            ' link is not queued.
                            If (templateParentNode.NodeType = XmlNodeType.Element And templateParentNode.Name = "a") Then
                                chkImgHrefList.Add(templateParentNode)
                            End If

                        End If
                    Next

                End If

                If Not IsNothing(chkImgHrefList) Then
                    For Each templateHrefNode In chkImgHrefList
                        If ChkUseImgTag(templateHrefNode) Then

                            ' Each queued anchor yields one detail: href is the link target and
                            ' src the first img inside it, so an anchor around several images
                            ' records only the first.
                            Dim imgInfo As New ClassMTBlogImageDetail

                            Dim link As String = GetAttributeValue(templateHrefNode, "href")

                            '   相対パスを解決する
                            If (link.IndexOf("//") = 0) Then
                                link = "http:" & link
                            End If
                            imgInfo.href = link

                            Dim tmpList As ArrayList = GetElementsByTagName(templateHrefNode, "img", "src", "")
                            If (Not IsNothing(tmpList)) Then
                                For Each templateSrcNode As XmlNode In tmpList
                                    imgInfo.src = GetAttributeValue(templateSrcNode, "src")
                                    Exit For
                                Next
                            Else
                                imgInfo.src = Nothing
                            End If

                            _content.addImageDetail(imgInfo)

                        End If
                    Next
                End If

            End If

            '   コメントの取得
            elementName = "div"
            attrName = "class"
            attrValue = "blogComment"
            ' Comments and trackbacks are read in both modes, which lets SetContent collect them
            ' from every comment page.
            nodeList = GetElementsByTagName(rootNode, elementName, attrName, attrValue)
            If (Not IsNothing(nodeList)) Then
                For Each itemNode As Object In nodeList
                    _content.addComment(GetComment(itemNode))
                Next
            End If

            '   トラックバックの取得
            elementName = "div"
            attrName = "id"
            attrValue = "trackback"
            nodeList = GetElementsByTagName(rootNode, elementName, attrName, attrValue)
            If (Not IsNothing(nodeList)) AndAlso nodeList.Count > 0 Then
                ' Only the first div#trackback is searched; each ul matched by the title query
                ' inside it becomes one ping.
                Dim pingNode As Object = nodeList(0)
                nodeList = GetElementsByTagName(pingNode, "ul", "title", "")
                If (Not IsNothing(nodeList)) Then
                    For Each pingNode In nodeList
                        _content.addPing(GetPing(pingNode))
                    Next
                End If
            End If

            '   コメントの次ページURLの取得
            elementName = "a"
            attrName = "class"
            attrValue = "nextPage"
            nodeList = GetElementsByTagName(rootNode, elementName, attrName, attrValue)
            If (Not IsNothing(nodeList)) AndAlso nodeList.Count > 0 Then
                For Each pageNode As Object In nodeList
                    nextCommentPageStartUrl = GetAttributeValue(pageNode, "href")
                    ' Only a nextPage link whose href contains "comment_module" counts, so other
                    ' links with that class never start comment paging.
                    If nextCommentPageStartUrl.IndexOf("comment_module") >= 0 Then
                        nextUrl = nextCommentPageStartUrl
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            Throw
        Finally
            rootNode = Nothing
            node = Nothing
        End Try
        Return nextUrl
    End Function

    ''' <summary>
    ''' Builds one comment from a blogComment div; the author link supplies both name and URL, and
    ''' the lookups expect the author link, body div and time span to exist.
    ''' </summary>
    Private Function GetComment(ByVal node As XmlNode)
        Dim comment As New ClassMTBlogComment
        Dim retNode As XmlNode

        '   著者の取得
        comment.author = GetNode(node, "a", "class", "commentAuthor").InnerText
        comment.author = comment.author.Replace(vbCr, " ").Replace(vbLf, " ")
        '   本文の取得
        comment.body = RemoveTag(GetNode(node, "div", "class", "commentBody"), "img").InnerXml
        ' The body keeps inner markup minus img tags with line breaks removed outright, while
        ' breaks in the author become spaces.
        comment.body = comment.body.Replace(vbCr, "").Replace(vbLf, "")
        '   メールアドレスの取得
        comment.email = ""
        '   投稿日時取得用書式設定
        comment.dateFormat = "yyyy-MM-dd HH:mm:ss"

        '   日付の取得
        comment.dateValue = GetNode(node, "span", "class", "commentTime").InnerText
        comment.ip = ""


        '   URLの取得
        retNode = GetNode(node, "a", "class", "commentAuthor")
        comment.url = GetAttributeValue(retNode, "href")

        Return comment
    End Function

    ''' <summary>
    ''' Reads a trackback ul: its title attribute is the date, and the bodycontent spans are taken
    ''' by position, 0 as blog name, 1 as linked title with its first child's href as URL, 2 as
    ''' excerpt, so three spans are expected.
    ''' </summary>
    Private Function GetPing(ByVal node As XmlNode)
        Dim ping As New ClassMTBlogPing
        Dim nodeList As ArrayList

        ping.dateFormat = "yyyy-MM-dd HH:mm:ss"
        ping.dateValue = GetAttributeValue(node, "title")

        'span属性一覧
        nodeList = GetElementsByTagName(node, "span", "class", "bodycontent")
        ping.blogName = nodeList(0).InnerText
        ping.url = GetAttributeValue(nodeList(1).FirstChild, "href")
        ping.title = nodeList(1).InnerText

        ping.body = nodeList(2).InnerText

        ping.ip = ""

        Return ping
    End Function

    ''' <summary>
    ''' Drops as many leading characters as cutStr has without checking they match: "テーマ：日記" minus
    ''' the four-character prefix gives "日記"; text shorter than the prefix makes Substring throw.
    ''' </summary>
    Private Function CutValue(ByVal targetStr As String, ByVal cutStr As String) As String
        '   記事のテーマ/カテゴリーのタイトルから不要文字を削除する
        CutValue = targetStr.Substring(cutStr.Length, targetStr.Length - cutStr.Length)
    End Function

    ''' <summary>
    ''' A URL that already serves an image content type is returned as is; otherwise the page is
    ''' downloaded and five extractors run in a fixed order, the first non-empty result winning.
    ''' </summary>
    Public Overrides Function GetDownloadImageUrl(ByVal url As String) As String
        Dim imageUrl As String = Nothing

        Try
            '   絶対パスに変換したURLが画像そのものだった場合はそのまま返す
            Dim contentType As String = GetContentType(url, "")

            If (Not contentType Is Nothing) Then
                If contentType.IndexOf("image") >= 0 Then
                    Return url
                End If
            End If

            If _parentObject.IsExec = False Then
                Throw New CancelException()
            End If

            '   処理内容：ブログ記事から、画像の掲載されているURLを調査しダウンロードパスを返す
            Dim path As String = Me.DownloadXmlFile3(url, 0UI)
            Me.Open(path)

            If url.Contains("ameblo.jp") Then
                imageUrl = GetAmebloViewerImageUrl()
            End If
            ' In VB a string compares equal to Nothing when it is Nothing or empty, so an empty
            ' src also moves on to the next pattern.
            If (imageUrl = Nothing) Then
                '   <img id="imageMain" src="...">
                imageUrl = GetImageUrl()
            End If
            If (imageUrl = Nothing) Then
                '   <a id="imageLink" ...><img src="..."></a>
                imageUrl = GetImageUrl2()
            End If
            If (imageUrl = Nothing) Then
                '   <div id="imageMain"><img src="..."></div>
                imageUrl = GetImageUrl3()
            End If
            If (imageUrl = Nothing) Then
                '   <img id="centerImg" src="...">
                imageUrl = GetImageUrl4()
            End If
            Application.DoEvents()

        Catch ex As System.Net.WebException
            '   取得した要素が存在しないURLなどの場合
            GetDownloadImageUrl = Nothing
        Catch ex As Exception
            Throw ex
        Finally
            ' Close runs on every path; a WebException from either request returns Nothing because
            ' imageUrl is still unset at that point.
            MyBase.Close()
        End Try

        Return imageUrl
    End Function

    ''' <summary>
    ''' Takes the argument of new Amb.Ameblo.Image(...) from the page markup; the pattern stops at
    ''' the first ')' and the last match wins, since each overwrites allText.
    ''' </summary>
    Private Function GetAmebloViewerImageUrl() As String
        Dim resultStr As String = Nothing

        '   アメブロの画像ビューアに埋め込まれたJSONから画像URLを取得する
        Dim jss As New JavaScriptSerializer()
        Dim allText As String = GetRootNode().InnerXml

        Try
            '   new Amb.Ameblo.Image( ～ ) の中身を切り出す
            Dim m As MatchCollection = Regex.Matches(allText,
        "new\s+Amb\.Ameblo\.Image\((?<json>[^\)]*?)\)",
        RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            For Each ms As Match In m
                allText = ms.Groups("json").Value
            Next

            ' The path is imgData.current.imgList[0].imgUrl; with no match allText is still the
            ' whole page, deserialization fails, and the Catch logs and returns Nothing so the
            ' caller falls back to markup searches.
            resultStr = jss.DeserializeObject(allText)("imgData")("current")("imgList")(0)("imgUrl").ToString

            If Not IsNothing(resultStr) Then
                ' The extracted value is a path, appended to the fixed host string.
                resultStr = "http://stat.ameba.jp" & resultStr
            End If
        Catch ex As Exception
            _parentObject.ShowTextBoxMessage("       --> アメブロ画像倉庫からのimg抽出エラー")
        End Try

        Return resultStr
    End Function

    '   メインコンテンツである画像を取得する
    Private Function GetImageUrl() As String
        Dim url As String = Nothing
        Dim rootNode As XmlNode
        Dim nodeList As ArrayList
        Dim node As XmlNode

        Try
            '   最初に記事のルートタグを探す
            rootNode = GetRootNode()

            ' The first img with id imageMain wins; its src is returned unchanged, relative or
            ' not.
            nodeList = GetElementsByTagName(rootNode, "img", "id", "imageMain")
            If (Not IsNothing(nodeList)) Then
                If (nodeList.Count > 0) Then
                    For Each node In nodeList
                        url = GetAttributeValue(node, "src")
                        Exit For
                    Next
                End If
            End If

        Catch ex As Exception

            Throw ex

        Finally
            rootNode = Nothing
            node = Nothing
            nodeList = Nothing
        End Try
        Return url
    End Function

    ''' <summary>
    ''' Slices the first a#imageLink's inner markup after the first src=, skipping the opening
    ''' quote, up to the next double quote: in &lt;img src="a.jpg" /&gt;, src= is at 5, indexS is
    ''' 10, the quote is at 15, giving a.jpg.
    ''' </summary>
    Private Function GetImageUrl2() As String
        Dim markup As String
        Dim rootNode As XmlNode
        Dim nodeList As ArrayList
        Dim imageUrl As String = Nothing
        Dim indexS, indexE As Integer

        Try
            rootNode = GetRootNode()

            nodeList = GetElementsByTagName(rootNode, "a", "id", "imageLink")
            If (Not IsNothing(nodeList)) Then
                If (nodeList.Count > 0) Then
                    For Each node As XmlNode In nodeList
                        markup = node.InnerXml
                        indexS = markup.IndexOf("src=") + 5
                        indexE = markup.IndexOf("""", indexS)
                        imageUrl = markup.Substring(indexS, indexE - indexS)
                        Exit For
                    Next
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return imageUrl
    End Function

    ''' <summary>
    ''' Same slicing as GetImageUrl2 but on the inner markup of the first div#imageMain, so it reads
    ''' the first src= inside that div.
    ''' </summary>
    Private Function GetImageUrl3() As String
        Dim markup As String
        Dim rootNode As XmlNode
        Dim nodeList As ArrayList
        Dim imageUrl As String = Nothing
        Dim indexS, indexE As Integer

        Try
            rootNode = GetRootNode()
            nodeList = GetElementsByTagName(rootNode, "div", "id", "imageMain")
            If (Not IsNothing(nodeList)) Then
                If (nodeList.Count > 0) Then
                    For Each node As XmlNode In nodeList
                        markup = node.InnerXml
                        indexS = markup.IndexOf("src=") + 5
                        indexE = markup.IndexOf("""", indexS)
                        imageUrl = markup.Substring(indexS, indexE - indexS)
                        Exit For
                    Next
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return imageUrl
    End Function

    ''' <summary>
    ''' Slices the img#centerImg's own OuterXml, since its src sits on the element itself; the slice
    ''' expects a double-quoted value.
    ''' </summary>
    Private Function GetImageUrl4() As String
        Dim markup As String
        Dim rootNode As XmlNode
        Dim nodeList As ArrayList
        Dim imageUrl As String = Nothing
        Dim indexS, indexE As Integer

        Try
            rootNode = GetRootNode()
            nodeList = GetElementsByTagName(rootNode, "img", "id", "centerImg")
            If (Not IsNothing(nodeList)) Then
                If (nodeList.Count > 0) Then
                    For Each node As XmlNode In nodeList
                        markup = node.OuterXml
                        indexS = markup.IndexOf("src=") + 5
                        indexE = markup.IndexOf("""", indexS)
                        imageUrl = markup.Substring(indexS, indexE - indexS)
                        Exit For
                    Next
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return imageUrl
    End Function

End Class
