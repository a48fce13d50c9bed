''' <summary>
''' Edits the body-text templates of one service, picked by the ServiceName set before the form
''' loads. Each template is stored as an XMLTemplate entry with a service name, a setting name and
''' content. Every change follows the same path: read all stored templates with
''' XMLData.TempReader(""), change the entries whose ServiceName equals _ServiceName, write the
''' whole array back with TempWriter, then let startUp rebuild the lists. Items supplies the "[[
''' %key% ]]" placeholders and their preview values, and Tags supplies HTML snippets; both feed
''' btnAdd, which inserts text into txtHonbun. Each text change redraws a preview in one frmBrowser
''' shared by all instances, and tempEnabledSet runs after most actions to match the buttons to the
''' template-list selection. Window size, position and splitter distance go to a per-machine,
''' per-user ini file through frmBlogMain.
''' </summary>
Public Class frmTemplate
    '初期化
    Sub New()

        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub
    ''' <summary>
    ''' Keys fill lstTemplateItem and become "[[ %key% ]]" placeholders; values are what
    ''' CreateHonbun substitutes in the preview. Empty by default, so with no caller value the item
    ''' list stays empty.
    ''' </summary>
    Private _Items As New Specialized.NameValueCollection

    ''' <summary>
    ''' Replaces the collection reference. startUp and CreateHonbun read it each time they run, so a
    ''' value set after Load shows in the list at the next startUp.
    ''' </summary>
    Public WriteOnly Property Items() As Specialized.NameValueCollection
        Set(ByVal aItems As Specialized.NameValueCollection)
            _Items = aItems
        End Set
    End Property

    ''' <summary>
    ''' Filter for every read and write: only entries whose ServiceName equals this string are
    ''' listed, edited, copied, renamed, deleted or moved, and new templates are created under it.
    ''' </summary>
    Private _ServiceName As String = ""

    Public WriteOnly Property ServiceName() As String
        Set(ByVal aServiceName As String)
            _ServiceName = aServiceName
        End Set
    End Property

    ''' <summary>
    ''' Keys fill lstHtmlTag; the first value of a key is the snippet btnAdd inserts. In a snippet,
    ''' "test" marks where the selected text goes, and a snippet containing CRLF is read as opening
    ''' line, per-item line and closing line.
    ''' </summary>
    Private _Tags As New Specialized.NameValueCollection

    Public WriteOnly Property Tags() As Specialized.NameValueCollection
        Set(ByVal aTags As Specialized.NameValueCollection)
            _Tags = aTags
        End Set
    End Property
    ''' <summary>
    ''' Shared, so every frmTemplate instance drives the same preview window. It is closed when this
    ''' form closes and when tempEnabledSet finds no selected template.
    ''' </summary>
    Private Shared _frmBrowserInstance As frmBrowser

#Region "フォームの読み込み・終了"
    ''' <summary>
    ''' The ini path is DirName &amp; machine name &amp; "-" &amp; user name &amp; "sns.ini", so
    ''' each user on each machine keeps a separate layout; Load reads the same keys back.
    ''' </summary>
    Private Sub frmTemplate_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'フォームのサイズ変更を保存
        frmBlogMain.PutIni("blog", "TempHeight", Me.Height, frmBlogMain.DirName & Environment.MachineName & "-" & Environment.UserName & "sns.ini")  'フォーム高さ
        frmBlogMain.PutIni("blog", "TempWidth", Me.Width, frmBlogMain.DirName & Environment.MachineName & "-" & Environment.UserName & "sns.ini")    'フォーム幅
        frmBlogMain.PutIni("blog", "TempTop", Me.Top.ToString, frmBlogMain.DirName & Environment.MachineName & "-" & Environment.UserName & "sns.ini")      '画面トップ位置
        frmBlogMain.PutIni("blog", "TempLeft", Me.Left.ToString, frmBlogMain.DirName & Environment.MachineName & "-" & Environment.UserName & "sns.ini")    '画面左位置
        frmBlogMain.PutIni("blog", "Border", SplitContainer1.SplitterDistance, frmBlogMain.DirName & Environment.MachineName & "-" & Environment.UserName & "sns.ini")      '分割バーの位置
        ' Because the browser field is shared, it would otherwise stay open after the editor
        ' closes.
        If _frmBrowserInstance IsNot Nothing Then
            _frmBrowserInstance.Close()
        End If
    End Sub

    ''' <summary>
    ''' Restores the layout saved by FormClosing. Defaults are 489 high, 855 wide, at top 30 and
    ''' left 30; a negative stored value is clamped to 0, e.g. a stored TempLeft of -8 puts the form
    ''' at Left 0.
    ''' </summary>
    Private Sub frmTemplate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'フォームのサイズを読込
        Dim fh, fw As Integer
        fh = frmBlogMain.GetIni("blog", "TempHeight", "489", frmBlogMain.DirName & Environment.MachineName & "-" & Environment.UserName & "sns.ini") 'フォーム高さ
        If fh < 0 Then
            Me.Height = 0
        Else
            Me.Height = fh
        End If

        fw = frmBlogMain.GetIni("blog", "TempWidth", "855", frmBlogMain.DirName & Environment.MachineName & "-" & Environment.UserName & "sns.ini")  'フォーム幅
        If fw < 0 Then
            Me.Width = 0
        Else
            Me.Width = fw
        End If

        fh = frmBlogMain.GetIni("blog", "TempTop", "30", frmBlogMain.DirName & Environment.MachineName & "-" & Environment.UserName & "sns.ini") '画面トップ位置
        If fh < 0 Then
            Me.Top = 0
        Else
            Me.Top = fh
        End If

        fh = frmBlogMain.GetIni("blog", "TempLeft", "30", frmBlogMain.DirName & Environment.MachineName & "-" & Environment.UserName & "sns.ini") '画面左位置
        If fh < 0 Then
            Me.Left = 0
        Else
            Me.Left = fh
        End If

        SplitContainer1.SplitterDistance = frmBlogMain.GetIni("blog", "Border", 0, frmBlogMain.DirName & Environment.MachineName & "-" & Environment.UserName & "sns.ini") '一覧の表示幅・インデックスのインデックスを指定（最後の数字）

        ' startUp fills the lists and selects the first template, and that selection loads its
        ' text. tempEnabledSet then runs to cover an empty list, where no selection event fires.
        startUp()
        tempEnabledSet()

    End Sub
#End Region

#Region "起動時にデータベースからドロップダウンの値を取得"
    ''' <summary>
    ''' Rebuilds all three lists from _Items, the stored templates and _Tags, re-reading the store
    ''' on each call. Every writing handler calls it afterwards so the lists match the file. On an
    ''' error, a message box is shown and the error is logged, and the lists may be left partly
    ''' filled.
    ''' </summary>
    Private Sub startUp()

        Dim data As XMLTemplate() = XMLData.TempReader("")
        Try
            lstTemplateItem.Items.Clear()
            For i As Integer = 0 To _Items.Count - 1
                lstTemplateItem.Items.Add(_Items.GetKey(i))
            Next
            ' Only visibility is set here; whether the button can be clicked is left to
            ' tempEnabledSet.
            btnPreview.Visible = True

            lstTemplateName.Items.Clear()
            ' TempReader can return Nothing when no templates are stored; the name list then stays
            ' empty.
            If data Is Nothing Then
            Else
                For Each temp As XMLTemplate In data
                    ' Names are added in stored-array order, so list positions follow the array
                    ' order that btnUp and btnDown rearrange.
                    If temp.ServiceName = _ServiceName Then
                        lstTemplateName.Items.Add(temp.SettingName)
                    End If
                Next
            End If
            data = Nothing

            ' Setting SelectedIndex raises lstTemplateName_SelectedIndexChanged, which loads that
            ' template's text into txtHonbun.
            If lstTemplateName.Items.Count > 0 Then
                lstTemplateName.SelectedIndex = 0
            End If

            lstHtmlTag.Items.Clear()
            For i = 0 To _Tags.Count - 1
                lstHtmlTag.Items.Add(_Tags.Keys(i))
            Next
        Catch ex As Exception
            MsgBox("エラーが発生しました。" & vbNewLine & ex.Message, MsgBoxStyle.Exclamation, "エラー")
            cLogger.LogWrite("エラー", cLogger.MessageType.Fatal, ex)
        Finally
            If data IsNot Nothing Then
                data = Nothing
            End If

        End Try

    End Sub
#End Region

#Region "新規作成"
    ''' <summary>
    ''' Asks for a new setting name and creates an empty template for this service. The dialog
    ''' receives the existing names for its duplicate warning. A blank or cancelled input stops
    ''' here; on success the list is rebuilt and the new name selected.
    ''' </summary>
    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click

        Dim newSetName As String = String.Empty
        Dim data As XMLTemplate() = XMLData.TempReader("")
        Dim existSettingName As String() = {}
        Dim existNameCount As Long = 0
        If data IsNot Nothing Then
            For i = 0 To data.Count - 1
                ' Names are gathered for this form's service. This list feeds the duplicate-name
                ' warning in the edit box.
                If data(i).ServiceName = _ServiceName Then
                    ' ReDim Preserve with upper bound existNameCount grows the array by one slot
                    ' per match: after two matches it holds names at indices 0 and 1.
                    ReDim Preserve existSettingName(existNameCount)
                    existSettingName(existNameCount) = data(i).SettingName
                    existNameCount += 1
                End If
            Next
        End If

        ' frmEditBox is used through its default instance; textInput is read before Dispose
        ' because the entered value lives on that instance.
        With frmEditBox
            .lblTextSet = "設定名を入力してください。"
            .ttlTextSet = "設定名入力"
            .textInput = ""
            .lblWarningSet = "同じ設定名があります。"
            .banStrSet = existSettingName
            .txtImeMode = ImeMode.Hiragana
            .StartPosition = FormStartPosition.CenterParent
            .ShowDialog()
            newSetName = .textInput
            .Dispose()
        End With

        If String.IsNullOrEmpty(newSetName) Then
            Exit Sub
        End If

        If XMLData.NewTempWriter(_ServiceName, newSetName) = True Then
            startUp()
            ' startUp has already selected index 0, so this loop moves the selection to the
            ' template just created, which also loads its text.
            For tempnum As Integer = 0 To lstTemplateName.Items.Count - 1
                If CStr(lstTemplateName.Items(tempnum)) = newSetName Then
                    lstTemplateName.SelectedIndex = tempnum
                    Exit For
                End If
            Next
            MsgBox(newSetName & " を作成しました", MsgBoxStyle.Information, "BlogTool")
        Else
            MsgBox("新規作成に失敗しました", MsgBoxStyle.Exclamation, "BlogTool")

        End If

    End Sub
#End Region

#Region "ボタンの操作可 不可"
    ''' <summary>
    ''' The first two branches are the same: with no templates, or none selected, the editing
    ''' buttons and txtHonbun are disabled, the body is cleared and the preview is closed. btnNew,
    ''' btnUp and btnDown are never changed here.
    ''' </summary>
    Private Sub tempEnabledSet()
        If lstTemplateName.Items.Count = 0 Then
            btnDel.Enabled = False
            btnSetCopy.Enabled = False
            btnSetChange.Enabled = False
            btnAdd.Enabled = False
            btnSave.Enabled = False
            btnClear.Enabled = False
            btnPreview.Enabled = False
            txtHonbun.Enabled = False
            txtHonbun.Text = ""
            If _frmBrowserInstance IsNot Nothing Then
                _frmBrowserInstance.Close()
            End If
        ElseIf lstTemplateName.SelectedIndex < 0 Then
            btnDel.Enabled = False
            btnSetCopy.Enabled = False
            btnSetChange.Enabled = False
            btnAdd.Enabled = False
            btnSave.Enabled = False
            btnClear.Enabled = False
            btnPreview.Enabled = False
            txtHonbun.Enabled = False
            txtHonbun.Text = ""
            If _frmBrowserInstance IsNot Nothing Then
                _frmBrowserInstance.Close()
            End If
        Else
            btnDel.Enabled = True
            btnSetCopy.Enabled = True
            btnSetChange.Enabled = True
            btnAdd.Enabled = True
            btnSave.Enabled = True
            btnClear.Enabled = True
            btnPreview.Enabled = True
            txtHonbun.Enabled = True
        End If

    End Sub
#End Region

#Region "削除"
    ''' <summary>
    ''' Deletes the selected template after a Yes confirmation by writing back a copy of the stored
    ''' array without that entry. The list is then rebuilt and the entry before the deleted one is
    ''' selected.
    ''' </summary>
    Private Sub btnDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDel.Click

        'データの選択がされているか確認
        If lstTemplateName.SelectedIndex < 0 Then
            MsgBox("削除したい設定名を選択してください", MsgBoxStyle.Exclamation, "削除対象未選択")
            Exit Sub
        Else
            Dim tmpIndex As Integer = lstTemplateName.SelectedIndex
            Try
                'データの削除と編集
                If MsgBox(lstTemplateName.SelectedItem & "を削除します。よろしいですか？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "削除確認") = MsgBoxResult.Yes Then
                    Dim temps() As XMLTemplate = XMLData.TempReader("")
                    ' Upper bound Length - 2 gives one element fewer than the stored array.
                    Dim tempes(temps.Length - 2) As XMLTemplate
                    Dim tempnum As Integer = 0
                    For i = 0 To temps.Length - 1
                        If temps(i).ServiceName = _ServiceName And temps(i).SettingName = lstTemplateName.SelectedItem Then
                            ' Once the match is passed, tempnum is 1, so each later entry lands
                            ' one slot earlier: deleting B from A, B, C gives A, C.
                            tempnum = 1
                        Else
                            tempes(i - tempnum) = temps(i)
                        End If
                    Next
                    XMLData.TempWriter(tempes)
                    startUp()
                Else
                    Exit Sub
                End If

                'ボタンの操作可 不可の処理
                tempEnabledSet()
                ' Deleting at index 2 selects index 1. Deleting at index 0 sets -1, which leaves
                ' nothing selected, and the selection handler then disables editing through
                ' tempEnabledSet.
                lstTemplateName.SelectedIndex = tmpIndex - 1
            Catch ex As Exception
                MsgBox("エラーが発生しました。" & vbNewLine & ex.Message, MsgBoxStyle.Exclamation, "エラー")
                cLogger.LogWrite("エラー", cLogger.MessageType.Fatal, ex)
            End Try
        End If
    End Sub
#End Region

#Region "コピー"
    ''' <summary>
    ''' Duplicates the selected template under a name entered in the dialog, which starts filled
    ''' with the current name. The new array has one extra slot, and the copy is placed in that last
    ''' slot, so it appears last in the list.
    ''' </summary>
    Private Sub btnSetCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetCopy.Click

        Dim copySetName As String = String.Empty
        Dim datas As XMLTemplate() = XMLData.TempReader("")
        Dim dataes() As XMLTemplate

        Dim existSettingName As String() = {}

        Dim existNameCount As Long = 0

        If datas IsNot Nothing Then
            For i = 0 To datas.Count - 1
                If datas(i).ServiceName = _ServiceName Then
                    ReDim Preserve existSettingName(existNameCount)
                    existSettingName(existNameCount) = datas(i).SettingName
                    existNameCount += 1
                End If
            Next
        End If

        With frmEditBox
            .lblTextSet = "設定名を入力してください。"
            .ttlTextSet = "設定名入力"
            .textInput = lstTemplateName.SelectedItem
            .lblWarningSet = "同じ設定名があります。"
            .banStrSet = existSettingName
            .txtImeMode = ImeMode.Hiragana
            .StartPosition = FormStartPosition.CenterParent
            .ShowDialog()
            copySetName = .textInput
            .Dispose()
        End With

        If String.IsNullOrEmpty(copySetName) Then
            Exit Sub
        End If

        ' The upper bound equals the old length: with 3 stored entries the indices run 0..3, and
        ' slot 3 takes the copy.
        ReDim dataes(datas.Length)

        For i As Integer = 0 To datas.Length - 1
            dataes(i) = New XMLTemplate

            If datas(i).ServiceName = _ServiceName And datas(i).SettingName = lstTemplateName.SelectedItem Then
                dataes(dataes.Length - 1) = New XMLTemplate
                dataes(dataes.Length - 1).ServiceName = _ServiceName
                dataes(dataes.Length - 1).SettingName = copySetName
                dataes(dataes.Length - 1).Tempcontent = datas(i).Tempcontent

            End If

            ' Each original entry keeps its own index; only the last slot differs from the stored
            ' array.
            dataes(i) = datas(i)
        Next

        XMLData.TempWriter(dataes)

        startUp()
        tempEnabledSet()

        ' There is no Exit For, so if several entries match, the last one stays selected.
        For tempnum As Integer = 0 To lstTemplateName.Items.Count - 1
            If CStr(lstTemplateName.Items(tempnum)) = copySetName Then
                lstTemplateName.SelectedIndex = tempnum
            End If
        Next
    End Sub
#End Region

#Region "設定名変更"
    ''' <summary>
    ''' Renames the selected template. The dialog starts with the current name, and each stored
    ''' entry of this service with the old name takes the new one.
    ''' </summary>
    Private Sub btnSetChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetChange.Click

        Dim newSetName As String = lstTemplateName.SelectedItem


        Dim datas As XMLTemplate() = XMLData.TempReader("")
        Dim existSettingName As String() = {}

        Dim existNameCount As Long = 0

        If datas IsNot Nothing Then
            For i = 0 To datas.Count - 1
                If datas(i).ServiceName = _ServiceName Then
                    ReDim Preserve existSettingName(existNameCount)
                    existSettingName(existNameCount) = datas(i).SettingName
                    existNameCount += 1
                End If
            Next
        End If

        With frmEditBox
            .lblTextSet = "設定名を入力してください。"
            .ttlTextSet = "設定名入力"
            .textInput = lstTemplateName.SelectedItem
            .lblWarningSet = "同じ設定名があります。"
            .banStrSet = existSettingName
            .txtImeMode = ImeMode.Hiragana
            .StartPosition = FormStartPosition.CenterParent
            .ShowDialog()
            newSetName = .textInput
            .Dispose()
        End With

        If String.IsNullOrEmpty(newSetName) Then
            Exit Sub
        End If

        For i = 0 To datas.Length - 1
            ' SelectedItem still holds the old name here, because the list is rebuilt only after
            ' the write.
            If datas(i).ServiceName = _ServiceName And datas(i).SettingName = lstTemplateName.SelectedItem Then
                datas(i).SettingName = newSetName
            End If
        Next

        XMLData.TempWriter(datas)

        startUp()
        tempEnabledSet()

        For tempnum As Integer = 0 To lstTemplateName.Items.Count - 1
            If lstTemplateName.Items(tempnum) = newSetName Then
                lstTemplateName.SelectedIndex = tempnum
                Exit For
            End If
        Next

    End Sub
#End Region

#Region "選択されたアイテムの内容を表示"
    ''' <summary>
    ''' Loads the selected template's stored text into txtHonbun. Setting Text raises
    ''' txtHonbun_TextChanged, so the preview is refreshed as well.
    ''' </summary>
    Private Sub lstTemplateName_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstTemplateName.SelectedIndexChanged

        Dim data As XMLTemplate() = XMLData.TempReader("")
        Try

            For i As Integer = 0 To data.Length - 1
                If data(i).ServiceName = _ServiceName And data(i).SettingName = lstTemplateName.SelectedItem Then
                    ' Removing CR first and then turning LF into CRLF normalises both endings: "a"
                    ' CRLF "b" and "a" LF "b" both become "a" CRLF "b" in the box.
                    txtHonbun.Text = Replace(Replace(data(i).Tempcontent, vbCr, ""), vbLf, vbNewLine)
                End If
            Next
            tempEnabledSet()
        Catch ex As Exception
            MsgBox("エラーが発生しました。" & vbNewLine & ex.Message, MsgBoxStyle.Exclamation, "エラー")
            cLogger.LogWrite("エラー", cLogger.MessageType.Fatal, ex)
        Finally
            If data IsNot Nothing Then
                data = Nothing
            End If

        End Try

    End Sub
#End Region

#Region "保存"
    ''' <summary>
    ''' Stores the box text as the content of the selected template for this service and writes the
    ''' whole array back. The text is saved with the CRLF endings the TextBox holds. The
    ''' confirmation appears only when TempWriter returns True.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        'テンプレート読み込み
        Dim data As XMLTemplate() = XMLData.TempReader("")
        Try
            ' With nothing stored there is no entry to update, so the user is sent to the create
            ' button instead.
            If data Is Nothing Then
                MsgBox("新規作成ボタンから設定を作成してから保存してください。", MsgBoxStyle.Exclamation, "設定を作成してください")
                Exit Sub
            End If
            For i As Integer = 0 To data.Length - 1
                If data(i).ServiceName = _ServiceName And data(i).SettingName = lstTemplateName.SelectedItem Then
                    data(i).Tempcontent = txtHonbun.Text
                End If
            Next

            If XMLData.TempWriter(data) = True Then
                MsgBox("保存しました。", MsgBoxStyle.Information, "保存完了")
            End If
            tempEnabledSet()
        Catch ex As Exception
            MsgBox("エラーが発生しました。" & vbNewLine & ex.Message, MsgBoxStyle.Exclamation, "エラー")
            cLogger.LogWrite("エラー", cLogger.MessageType.Fatal, ex)
        Finally
            If data IsNot Nothing Then
                data = Nothing
            End If
        End Try

    End Sub
#End Region

#Region "ダブルクリック"
    ''' <summary>
    ''' A double-click first selects the clicked entry, so the simulated click inserts that entry.
    ''' </summary>
    Private Sub lstTemplateItem_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstTemplateItem.DoubleClick
        btnAdd.PerformClick()
    End Sub
    Private Sub lstHtmlTag_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstHtmlTag.DoubleClick
        btnAdd.PerformClick()
    End Sub
#End Region

#Region "* HTMLタグと項目入力のリストで選択状態にする"
    ''' <summary>
    ''' Keeps the two source lists exclusive, so btnAdd sees at most one selection. Setting the
    ''' other list to -1 raises its handler, which sees -1 and stops there.
    ''' </summary>
    Private Sub lstTemplateItem_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstTemplateItem.SelectedIndexChanged

        If lstTemplateItem.SelectedIndex >= 0 Then
            lstHtmlTag.SelectedIndex = -1
        End If
        tempEnabledSet()

    End Sub

    Private Sub lstHtmlTag_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstHtmlTag.SelectedIndexChanged

        If lstHtmlTag.SelectedIndex >= 0 Then
            lstTemplateItem.SelectedIndex = -1
        End If
        tempEnabledSet()

    End Sub
#End Region

#Region "追加"
    ''' <summary>
    ''' テキストを本文に追加
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click

        'どっちも選択されていなければ警告
        If lstTemplateItem.SelectedIndex < 0 And lstHtmlTag.SelectedIndex < 0 Then
            MsgBox("選んでから追加してください。", MsgBoxStyle.Exclamation, "未選択")
            Exit Sub
        End If

        '項目のlistから項目を選択していたら
        If Not lstTemplateItem.SelectedIndex < 0 Then
            '挿入開始位置を記憶
            Dim PointIndex As Integer = txtHonbun.SelectionStart
            '選択している項目を記憶
            Dim tmp As String = "[[ %" & Me.lstTemplateItem.SelectedItem & "% ]]"

            ' Item entries insert "[[ %key% ]]", the same pattern CreateHonbun replaces. The names
            ' checked here are wrapped as a link instead.
            If Me.lstTemplateItem.SelectedItem = "URL" Or _
            Me.lstTemplateItem.SelectedItem = "動的リンク" Or _
            Me.lstTemplateItem.SelectedItem = "スマートフォンリンク" Or _
            Me.lstTemplateItem.SelectedItem = "棟詳細リンク" Or _
            Me.lstTemplateItem.SelectedItem = "元付業者URL" Or _
            Me.lstTemplateItem.SelectedItem = "客付業者URL" Or _
            Me.lstTemplateItem.SelectedItem = "YoutubeURL" Then

                ' Selecting "URL" inserts <a href="[[ %URL% ]]">[[ %URL% ]]</a>, so the
                ' placeholder becomes both the target and the visible text.
                tmp = "<a href=""" & tmp & """>" & tmp & "</a>"

            End If

            '挿入開始位置までの文字列全体と挿入したい値と挿入開始位置以降の文字列全体を連結
            txtHonbun.Text = txtHonbun.Text.Substring(0, PointIndex) & tmp & txtHonbun.Text.Substring(PointIndex, txtHonbun.Text.Length - PointIndex)
            'フォーカス取得
            txtHonbun.Focus()
            '挿入位置を選択
            txtHonbun.Select(PointIndex + tmp.Length, 0)

            'ListBoxの選択項目が0なことを確認 >= 0 
        ElseIf Not lstHtmlTag.SelectedIndex < 0 Then

            '挿入開始位置を記憶
            Dim PointIndex As Integer = txtHonbun.SelectionStart
            '選択している項目を記憶
            Dim tmp As String() = _Tags.GetValues(lstHtmlTag.SelectedItem)

            ' Single-line snippet: "test" takes the selected text, and the result replaces the
            ' selection. With "abc" selected, "<b>test</b>" gives "<b>abc</b>" and the caret goes
            ' after it; with no selection it gives "<b></b>".
            If tmp(0).IndexOf(vbCrLf) < 0 Then
                Dim addStr As String = tmp(0).Replace("test", txtHonbun.SelectedText)

                '挿入開始位置までの文字列全体と挿入したい値と挿入開始位置以降の文字列全体を連結
                txtHonbun.Text = txtHonbun.Text.Substring(0, PointIndex) & addStr & txtHonbun.Text.Substring(PointIndex + txtHonbun.SelectedText.Length, txtHonbun.Text.Length - PointIndex - txtHonbun.SelectedText.Length)
                'フォーカス取得
                txtHonbun.Focus()
                '挿入位置を選択
                txtHonbun.Select(PointIndex + addStr.Length, 0)

            Else

                ' Multi-line snippet with nothing selected: inserted whole with "test" removed,
                ' returning before the final tempEnabledSet.
                If txtHonbun.SelectedText.Length <= 0 Then
                    txtHonbun.Text = txtHonbun.Text.Substring(0, PointIndex) & tmp(0).Replace("test", "") & txtHonbun.Text.Substring(PointIndex, txtHonbun.Text.Length - PointIndex)
                    Exit Sub
                End If
                Dim total(), firstAdd, strArray As String

                ' Only the first three lines are used: opening line, item line and closing line.
                ' "<ul>", "<li>test</li>", "</ul>" with "a" CRLF "b" selected gives <ul>,
                ' <li>a</li>, <li>b</li>, </ul>, each ending in CRLF, in place of the selection.
                total = Split(tmp(0), vbCrLf)
                firstAdd = total(0) & vbCrLf
                ' The selection is split on CRLF, and each piece is ended with CRLF again. Empty
                ' pieces are dropped, so blank selected lines add no item line.
                For Each strArray In Split(txtHonbun.SelectedText, vbCrLf)
                    If Not String.IsNullOrEmpty(strArray) Then
                        firstAdd = firstAdd & total(1).Replace("test", strArray) & vbCrLf
                    End If
                Next strArray
                firstAdd = firstAdd & total(2) & vbCrLf

                '挿入開始位置までの文字列全体と挿入したい値と挿入開始位置以降の文字列全体を連結
                txtHonbun.Text = txtHonbun.Text.Substring(0, PointIndex) & firstAdd & txtHonbun.Text.Substring(PointIndex + txtHonbun.SelectedText.Length, txtHonbun.Text.Length - PointIndex - txtHonbun.SelectedText.Length)

            End If

        End If
        tempEnabledSet()
    End Sub
#End Region

#Region "* テキストボックスの変更で更新"
    ''' <summary>
    ''' Each text change rewrites the preview file, but blgPreview does nothing unless the browser
    ''' is open and visible.
    ''' </summary>
    Private Sub txtHonbun_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtHonbun.TextChanged
        blgPreview()
        tempEnabledSet()
    End Sub
#End Region

#Region "クリア"
    ''' <summary>
    ''' Clears only on Yes; the stored template is unchanged until btnSave is clicked.
    ''' </summary>
    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click

        If MsgBox("クリアしてよろしいですか？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "クリア確認") = MsgBoxResult.Yes Then
            txtHonbun.Text = ""
        End If
        tempEnabledSet()
    End Sub
#End Region

#Region "プレビュー"

    ''' <summary>
    ''' A visible browser is left as it is, since text changes already refresh it. A hidden one is
    ''' disposed and replaced, and the new window is shown and filled at once by blgPreview.
    ''' </summary>
    Private Sub btnPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPreview.Click
        If _frmBrowserInstance Is Nothing Then

        Else
            '更新するかキレる、or 行数が多くなる処理をする場合、
            If _frmBrowserInstance.Visible = True Then
                Exit Sub
            Else
                'Disposeでプロセスリソースの破棄、終了が可能
                _frmBrowserInstance.Dispose()
                _frmBrowserInstance = Nothing

            End If
        End If
        _frmBrowserInstance = New frmBrowser()
        _frmBrowserInstance.Visible = True 'フォームの立ち上げ
        blgPreview()

        tempEnabledSet()


    End Sub
    ''' <summary>
    ''' ブログプレビュー
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub blgPreview()
        ' Returns without work until btnPreview has opened the browser and while it is hidden.
        If _frmBrowserInstance Is Nothing Then
            'blogPreviewから入る
            Exit Sub 'インスタンスを作ったまえに該当の処理が入る(何もしないことで、処理が呼ばれなくなる)

        Else
            '更新するかキレる
            If _frmBrowserInstance.Visible = True Then
            Else
                'Disposeでプロセスリソースの破棄、終了が可能 無効にする
                Exit Sub

            End If
        End If

        '今のリロード記述をコードに含ませる
        Dim preview As String
        preview = "<HEAD>" & vbNewLine
        preview &= "<TITLE>" & vbNewLine
        preview &= "プレビュー画面" & vbNewLine
        preview &= "</TITLE>" & vbNewLine
        preview &= "</HEAD>" & vbNewLine
        preview &= "<BODY>" & vbNewLine

        ' LF becomes <br> so line breaks show in HTML; "a" CRLF "b" becomes "a" CR "<br>b".
        ' Placeholders are then replaced by CreateHonbun.
        preview += CreateHonbun(txtHonbun.Text.Replace(vbLf, "<br>")) & vbNewLine
        preview &= "</BODY>" & vbNewLine
        preview &= "</HTML>"


        ' False overwrites any earlier test.html in DirName, and the file is written as shift_jis;
        ' urlGet is given the same path to display.
        Dim sw As New System.IO.StreamWriter(frmBlogMain.DirName & "test.html", False, System.Text.Encoding.GetEncoding("shift_jis"))
        sw.Write(preview)
        sw.Close()

        _frmBrowserInstance.urlGet(frmBlogMain.DirName & "test.html")


        tempEnabledSet()


    End Sub
#End Region

#Region "プレビュー用のブログ本文を作成"
    ''' <summary>
    ''' Replaces each "[[ %key% ]]" with the value at the same index in _Items. With key "Price" and
    ''' value "100", "[[ %Price% ]]" becomes "100". A key holding several values is replaced by
    ''' NameValueCollection's comma-joined string.
    ''' </summary>
    Private Function CreateHonbun(ByVal template As String)

        For i As Integer = 0 To _Items.Count - 1
            template = template.Replace("[[ %" & _Items.Keys(i) & "% ]]", _Items.Item(i))
        Next

        tempEnabledSet()
        Return template

    End Function
#End Region

#Region "* 一つ上に移動"
    ''' <summary>
    ''' Swaps the selected template with the one above it among this service's entries, then writes
    ''' the array back. Going through the array, the name above is met first and remembered with its
    ''' index; when the selected entry follows, it takes that index and the remembered entry takes
    ''' its slot. [X, A, B] with B selected becomes [X, B, A].
    ''' </summary>
    Private Sub btnUp_Click(sender As System.Object, e As System.EventArgs) Handles btnUp.Click
        ' Index 0 has no entry above it, and -1 means nothing is selected.
        If lstTemplateName.SelectedIndex < 1 Then
            Exit Sub
        End If
        ' startUp and the reselection load the stored text, which would drop unsaved edits, so the
        ' box text is kept here and put back at the end.
        Dim txtHonbunHeld As String = txtHonbun.Text
        Dim datas As XMLTemplate() = XMLData.TempReader("")
        Dim prevIndex As Integer = 0
        Dim dataTemp As New XMLTemplate
        Dim selItem As String = lstTemplateName.Items(lstTemplateName.SelectedIndex)

        Try
            If datas IsNot Nothing Then
                For i As Integer = 0 To datas.Length - 1
                    If datas(i).ServiceName = _ServiceName And datas(i).SettingName = CStr(lstTemplateName.Items(lstTemplateName.SelectedIndex)) Then
                        datas(prevIndex) = datas(i)
                        datas(i) = dataTemp
                    ElseIf datas(i).ServiceName = _ServiceName And datas(i).SettingName = CStr(lstTemplateName.Items(lstTemplateName.SelectedIndex - 1)) Then
                        dataTemp = datas(i)
                        prevIndex = i
                    End If
                Next
                XMLData.TempWriter(datas)
            End If
        Catch ex As Exception
            MsgBox("エラーが発生しました。" & vbNewLine & ex.Message, MsgBoxStyle.Exclamation, "エラー")
            cLogger.LogWrite("エラー", cLogger.MessageType.Fatal, ex)
        Finally
            If datas IsNot Nothing Then
                datas = Nothing
            End If
            ' After an error in the swap too, the list is rebuilt and the previous name reselected.
            startUp()
            For i As Integer = 0 To lstTemplateName.Items.Count - 1
                If selItem = lstTemplateName.Items(i) Then
                    lstTemplateName.SelectedIndex = i
                    Exit For
                End If

            Next
            txtHonbun.Text = txtHonbunHeld
        End Try

    End Sub
#End Region

#Region "* 一つ下に移動"

    ''' <summary>
    ''' Mirror of btnUp: the selected entry is met first and remembered, then the next name takes
    ''' its slot and the selected entry moves into the later one. [A, B] with A selected becomes [B,
    ''' A].
    ''' </summary>
    Private Sub btnDown_Click(sender As System.Object, e As System.EventArgs) Handles btnDown.Click
        ' No selection, or the last item, which has nothing below it.
        If lstTemplateName.SelectedIndex < 0 Or lstTemplateName.SelectedIndex = lstTemplateName.Items.Count - 1 Then
            Exit Sub

        End If

        Dim txtHonbunHeld As String = txtHonbun.Text
        Dim datas As XMLTemplate() = XMLData.TempReader("")
        Dim selIndex As Integer = 0
        Dim dataTemp As New XMLTemplate
        Dim selItem As String = lstTemplateName.Items(lstTemplateName.SelectedIndex)


        Try
            If datas IsNot Nothing Then
                For i As Integer = 0 To datas.Length - 1
                    If datas(i).ServiceName = _ServiceName And datas(i).SettingName = CStr(lstTemplateName.Items(lstTemplateName.SelectedIndex)) Then
                        dataTemp = datas(i)
                        selIndex = i
                    ElseIf datas(i).ServiceName = _ServiceName And datas(i).SettingName = CStr(lstTemplateName.Items(lstTemplateName.SelectedIndex + 1)) Then

                        datas(selIndex) = datas(i)
                        datas(i) = dataTemp
                    End If
                Next
                XMLData.TempWriter(datas)
            End If

        Catch ex As Exception
            MsgBox("エラーが発生しました。" & vbNewLine & ex.Message, MsgBoxStyle.Exclamation, "エラー")
            cLogger.LogWrite("エラー", cLogger.MessageType.Fatal, ex)
        Finally
            If datas IsNot Nothing Then
                datas = Nothing
            End If
            ' Runs after an error too, so the list matches the store again, the moved name stays
            ' selected and unsaved box text is restored.
            startUp()
            For i As Integer = 0 To lstTemplateName.Items.Count - 1
                If selItem = lstTemplateName.Items(i) Then
                    lstTemplateName.SelectedIndex = i
                    Exit For
                End If
            Next
            txtHonbun.Text = txtHonbunHeld
        End Try

    End Sub
#End Region

End Class
