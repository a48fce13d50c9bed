Imports System.Reflection

''' <summary>
''' What every test starts from: an empty B_SNS folder beside the test program, the program's shared
''' state as at start, and a timer that answers message boxes and drives dialogs as a user would.
''' </summary>
Public MustInherit Class TestBase

    Protected Shared ReadOnly AppDir As String = frmBlogMain.FilePathSet(Application.StartupPath)
    Protected Shared ReadOnly ShiftJis As Text.Encoding = Text.Encoding.GetEncoding("shift_jis")
    ''' <summary>The message boxes shown during the test: caption, a tab, then the text.</summary>
    Protected ReadOnly Messages As New List(Of String)
    ''' <summary>The button pressed on every message box.</summary>
    Protected Answer As DialogResult
    Protected Main As frmBlogMain
    Private ReadOnly Handlers As New List(Of KeyValuePair(Of Type, Action(Of Form)))
    Private WithEvents Clock As Timer

    Protected Shared ReadOnly Property Ini As String
        Get
            Return frmBlogMain.DirName & Environment.MachineName & "-" & Environment.UserName & "sns.ini"
        End Get
    End Property

    <SetUp>
    Public Sub ResetState()
        For Each d As String In {"B_SNS", "SNS"}
            If Directory.Exists(AppDir & d) Then Directory.Delete(AppDir & d, True)
        Next
        Directory.CreateDirectory(AppDir & "B_SNS")
        frmBlogMain.DirName = Application.StartupPath
        frmBlogMain.BlogItems.Clear()
        frmBlogMain.picFilePath = Nothing
        frmBlogMain.m_SettingName = New XMLDatablg
        Messages.Clear()
        Handlers.Clear()
        Answer = DialogResult.Yes
        Clock = New Timer With {.Interval = 50}
        Clock.Start()
    End Sub

    ''' <summary>A setting usable everywhere with, for each (blog, slot, id, user, password), that account.</summary>
    Protected Shared Function Setting(name As String, ParamArray accounts As Object()()) As XMLDatablg
        Dim d As New XMLDatablg With {.SettingName = name, .CompName = Environment.MachineName, .UserName = Environment.UserName}
        For Each a As Object() In accounts
            d.BlgPerData(CInt(a(0))).Id(CInt(a(1))) = CStr(a(2))
            d.BlgPerData(CInt(a(0))).UserName(CInt(a(1))) = CStr(a(3))
            d.BlgPerData(CInt(a(0))).Password(CInt(a(1))) = CStr(a(4))
        Next
        Return d
    End Function

    ''' <summary>Writes settings and templates (service "blog", name, body) into dir's store.</summary>
    Protected Shared Sub WriteStore(dir As String, settings As XMLDatablg(), ParamArray templates As String()())
        Dim old As String = frmBlogMain.DirName
        frmBlogMain.DirName = dir
        Directory.CreateDirectory(dir)
        If settings IsNot Nothing Then XMLData.XMLWriter(settings)
        If templates.Length > 0 Then XMLData.TempWriter(templates.Select(Function(t) New XMLTemplate With {.ServiceName = "blog", .SettingName = t(0), .Tempcontent = t(1)}).ToArray())
        frmBlogMain.DirName = old
    End Sub

    ''' <summary>Writes blogStatus.xml beside the program: the seven services on the stand-in at port,
    ''' JUGEM's endpoint carrying [domain], and the service numbered disabled with right 0.</summary>
    Protected Shared Sub WriteServices(port As Integer, Optional disabled As Integer = -1)
        Dim names As String() = {"FC2ブログ", "DTIブログ", "gooブログ", "seesaaブログ", "JUGEM", "ココログ", "ウェブリブログ"}
        Dim s As ServStatus() = names.Select(Function(n, i) New ServStatus With {.number = i, .right = If(i = disabled, 0, 1), .servName = n,
            .endPoint = "http://127.0.0.1:" & port & If(i = 4, "/[domain]", "") & "/xmlrpc"}).ToArray()
        Using w As New StreamWriter(AppDir & "blogStatus.xml")
            Call New Xml.Serialization.XmlSerializer(GetType(ServStatus())).Serialize(w, s)
        End Using
    End Sub

    ''' <summary>Writes the property file that this run was started with: key line, value line, ...</summary>
    Protected Shared Sub WriteProperties(ParamArray keysAndValues As String())
        File.WriteAllText(Command().Trim(""""c), String.Join(vbCrLf, keysAndValues) & vbCrLf, ShiftJis)
    End Sub

    ''' <summary>A small image file beside the test program.</summary>
    Protected Shared Function Picture(name As String) As String
        Using b As New Drawing.Bitmap(4, 4)
            b.Save(AppDir.TrimEnd("\"c) & "/" & name, If(name.EndsWith(".bmp"), Drawing.Imaging.ImageFormat.Bmp, Drawing.Imaging.ImageFormat.Png))
        End Using
        Return AppDir.TrimEnd("\"c) & "/" & name
    End Function

    <TearDown>
    Public Sub CloseForms()
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
            f.Close()
        Next
        Application.DoEvents()
        Clock.Dispose()
    End Sub

    ''' <summary>Starts the program's main window, as My.MyApplication does.</summary>
    Protected Function OpenMain() As frmBlogMain
        Main = My.MyProject.Forms.frmBlogMain
        Main.Show()
        Application.DoEvents()
        Return Main
    End Function

    ''' <summary>Runs action once on the next shown form of type T.</summary>
    Protected Sub WhenShown(Of T As Form)(action As Action(Of T))
        Handlers.Add(New KeyValuePair(Of Type, Action(Of Form))(GetType(T), Sub(f) action(CType(f, T))))
    End Sub

    ''' <summary>Answers the next file dialog with path, as a user typing it and pressing Open.</summary>
    Protected Sub ChooseFile(path As String)
        Handlers.Add(New KeyValuePair(Of Type, Action(Of Form))(GetType(CommonDialog).GetNestedType("DialogForm", Reflection.BindingFlags.NonPublic),
            Sub(f)
                Dim label As Label = f.Controls.OfType(Of Label).First(Function(l) l.Text.StartsWith("File name"))
                f.Controls.OfType(Of ComboBox).OrderBy(Function(c) Math.Abs(c.Top - label.Top)).First().Text = path
                f.AcceptButton.PerformClick()
            End Sub))
    End Sub

    Private Sub Clock_Tick(sender As Object, e As EventArgs) Handles Clock.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
            If Not f.Visible Or f.Tag IsNot Nothing Then Continue For
            If f.GetType().Name = "MessageBoxForm" Then
                f.Tag = True
                Messages.Add(f.Text & vbTab & CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                f.DialogResult = Answer
                Continue For
            End If
            Dim i As Integer = Handlers.FindIndex(Function(h) h.Key Is f.GetType())
            If i < 0 Then Continue For
            Dim action As Action(Of Form) = Handlers(i).Value
            Handlers.RemoveAt(i)
            f.Tag = True
            ' Run after this tick: a dialog the action opens needs the timer to tick again.
            f.BeginInvoke(New Action(Sub() action(f)))
        Next
    End Sub

End Class
