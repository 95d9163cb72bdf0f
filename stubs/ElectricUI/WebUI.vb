' Stand-in for the ElectricUI framework's WebUI. The real framework shows the pages in an embedded
' browser; this host plays the browser's part in text: it keeps each page's HTML, lets handlers
' write into it, prints it, and takes the user's actions from standard input.
'
' VIEW CONVENTIONS (app/html/<name>.html under the directory of the entry assembly):
'  - element: any tag with id="x" is #x; html("#x", s) replaces its inner HTML, html("#x", s, True) appends.
'  - include: <div data-include="sidemenu"></div> (sidemenu, usermenu, inc_saveas). The fragment
'    app/html/<name>.html, if present, becomes the div's content; the handler class <name>
'    (IPageIncludeHandler) is created with the page and called through the interface.
'  - field: <input id=..>, <select id=..>, <textarea id=..>, <input type="checkbox" id=..>. A button's
'    function gets every field of the page and the open modal keyed by id: checkbox -> Boolean,
'    a value that parses as an integer -> Integer, else String. Fields written later by handlers count too.
'  - button: any element with data-onclickFunc="Name" calls Public Function loadName(webui, jsonObj)
'    of the page handler, else its includes, else the open modal. data-args='{"k":1}' is merged into jsonObj.
'  - link: <a href="page.html">; class="player-link" playerID=n opens the playercard modal
'    (OnShowFromLink(webui, page, attributes), then OnShow); class="boxscore-link" boxscoreID=n goes to
'    boxscore.html and hands the attributes to its OnShowFromLink if it has one; class="nonplayer-link"
'    nonplayerID=n hands them to the page handler's OnShowFromLink if it has one.
'  - modal: app/html/playercard.html, handler class playercard (IPageModal); OnClose when closed.
'  Page hrefs are resolved like GoToPage: a leading app://, / or html/ is dropped, the rest is under app/html/.
'
' STANDARD INPUT, one action a line (Run); the same lines drive Execute:
'   set <id> <value>          set a field (any other key is sent as an extra key)
'   press <Name|n>            press a button: load<Name>(webui, fields as JSON)
'   call <name> [json|text]   call a function by name: {json} -> (webui, obj); nothing -> (); text -> (String);
'                             nothing, where a field's data-argfor="name ..." names it -> (that field's value)
'   link <n>                  follow link n       links  list every link
'   go <page.html>            navigate            show [#id]  print the page (or one element in full)
'   modal <playerID>          open the playercard close  close it
'   answer <path>             the next OS.promptForFile returns this path (none queued: "" = cancel)
'   sleep <ms>                wait               ! <action>  run at once, while the running action goes on
'   help                      this text          quit        exit (also at the end of input)
'   dialog                    print the open WinForms dialog (MessageBox, MsgBox, file dialog); one is printed when it opens
'   click <button text>       press that dialog's button   type <text>  fill its first text box (a file dialog's file name)
Namespace ElectricUI

    Public Class WebUI
        Friend Shared OwnerHandle As IntPtr = IntPtr.Zero

        Private Const Usage As String =
            "actions:  set <id> <value> | press <Name|n> | call <name> [json|text] | link <n> | links | go <page.html>" & vbLf &
            "          show [#id] | modal <playerID> | close | answer <path> | sleep <ms> | ! <action> | help | quit" & vbLf &
            "          dialog | click <button text> | type <text>   (for a WinForms dialog the program opens)"
        Private Shared ReadOnly VoidTags As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
            "input", "img", "br", "hr", "meta", "link", "area", "base", "col", "embed", "source", "track", "wbr"}
        Private Shared ReadOnly TagRx As New Regex("<!--.*?-->|<(/?)([a-zA-Z][a-zA-Z0-9:-]*)((?:[^>""']|""[^""]*""|'[^']*')*)>", RegexOptions.Singleline)
        Private Shared ReadOnly AttrRx As New Regex("([^\s=/""'<>]+)(?:\s*=\s*(?:""([^""]*)""|'([^']*)'|([^\s""'>]+)))?")

        Private ReadOnly mDocLock As New Object
        Private ReadOnly mOutLock As New Object
        Private ReadOnly mCaptures As New List(Of StringBuilder)
        Private mUI As Control
        Private mRoot As String

        Private mPageName As String = ""
        Private mPage As Object
        Private ReadOnly mIncludes As New List(Of Object)
        Private mDoc As String = ""
        Private mModal As Object
        Private mModalDoc As String
        Private ReadOnly mValues As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly mHidden As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly mNoted As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly mScripts As New List(Of String)
        Private ReadOnly mAnswers As New Queue(Of String)
        Private mCenter As String = ""
        Private mRight As String = ""
        Private mNavigating As Boolean
        Private mPending As String

        Private ReadOnly mQueue As New Queue(Of String)
        Private mEOF As Boolean

        Private ReadOnly mOS As New WebUIOS(Me)
        Private ReadOnly mAudio As New WebUIAudio(Me)

#Region "Members the program calls"

        ''' <summary>Replaces (append False) or extends (append True) the inner HTML of element "#id".</summary>
        Public Sub html(selector As String, html As String, Optional append As Boolean = False)
            Dim id = If(selector, "").Trim()
            If Not id.StartsWith("#") OrElse id.IndexOfAny(" .>[:".ToCharArray()) >= 0 Then
                Note("selector not supported: " & selector)
                Return
            End If
            id = id.Substring(1)
            Dim content = If(html, "")
            Dim found As Boolean
            SyncLock mDocLock
                If mModalDoc IsNot Nothing Then found = Replace(mModalDoc, id, content, append)
                If Not found Then found = Replace(mDoc, id, content, append)
                If found Then
                    mValues.Remove(id)
                    For Each f In Fields(Tokenize(content), content)
                        mValues.Remove(f.Id)
                    Next
                End If
            End SyncLock
            If Not found Then Note("no element #" & id & " on " & mPageName)
        End Sub

        ''' <summary>Fire-and-forget: the script is printed at once and kept for the next page print.</summary>
        Public Sub executeJavaScript(script As String)
            SyncLock mDocLock
                mScripts.Add(script)
            End SyncLock
            Print("script: " & script)
        End Sub

        ''' <summary>Navigates on the UI thread; asked during a page load, it runs after that load.</summary>
        Public Sub GoToPage(page As String, Optional flag As Boolean = False)
            runOnUIThread(Sub() Navigate(page, Nothing))
        End Sub

        Public Sub setCenterWindowRegion(html As String)
            mCenter = If(html, "")
        End Sub

        Public Sub setRightWindowRegion(text As String)
            mRight = If(text, "")
        End Sub

        ''' <summary>Runs a on the UI thread and waits for it (inline when there is no UI loop or already on it).</summary>
        Public Sub runOnUIThread(a As Action)
            Dim ui = mUI
            If ui Is Nothing OrElse Not ui.IsHandleCreated OrElse Not ui.InvokeRequired Then
                a()
            Else
                ui.Invoke(a)
            End If
        End Sub

        Public Sub clearHistory()
            Print("history cleared")
        End Sub

        Public ReadOnly Property OS As WebUIOS
            Get
                Return mOS
            End Get
        End Property

        Public ReadOnly Property Audio As WebUIAudio
            Get
                Return mAudio
            End Get
        End Property

        Public Sub messagePumpAll(n As Integer)
            Dim ui = mUI
            If ui IsNot Nothing AndAlso ui.IsHandleCreated AndAlso Not ui.InvokeRequired Then Application.DoEvents()
        End Sub

        Public Sub setVisible(selector As String, visible As Boolean)
            Dim id = If(selector, "").TrimStart("#"c)
            SyncLock mDocLock
                If visible Then mHidden.Remove(id) Else mHidden.Add(id)
            End SyncLock
        End Sub

        Public Sub enableNAV()
            Print("navigation enabled")
        End Sub

        ''' <summary>True when the program was installed through Steam (the file mainmenu checks exists).</summary>
        Public ReadOnly Property UsingSteam As Boolean
            Get
                Return File.Exists(Path.Combine(Root, "1819870_install.vdf"))
            End Get
        End Property

#End Region

#Region "The host loop"

        ''' <summary>Shows firstPage and runs the host: a WinForms message loop on this thread, actions read from standard input.</summary>
        Public Sub Run(firstPage As String)
            mUI = New Control()
            OwnerHandle = mUI.Handle
            Dim reader As New Thread(AddressOf ReadInput) With {.IsBackground = True}
            Dim dispatcher As New Thread(AddressOf Dispatch) With {.IsBackground = True}
            mUI.BeginInvoke(New Action(Sub() Navigate(firstPage, Nothing)))
            ' Dialogs the program opens (MessageBox, MsgBox, file dialogs) are printed when they open and
            ' answered with the dialog/click/type actions; the timer also ticks inside their modal loops.
            Dim watch As New System.Windows.Forms.Timer With {.Interval = 200}
            AddHandler watch.Tick, AddressOf WatchDialogs
            watch.Start()
            reader.Start()
            dispatcher.Start()
            Print("(type help for the actions)")
            Application.Run()
            mUI = Nothing
        End Sub

        ''' <summary>Performs one action line (see the top of this file) and returns what it printed.</summary>
        Public Function Execute(actionLine As String) As String
            Dim cap As New StringBuilder
            SyncLock mOutLock
                mCaptures.Add(cap)
            End SyncLock
            Try
                DoAction(If(actionLine, "").Trim())
            Catch ex As Exception
                PrintError("", ex)
            Finally
                SyncLock mOutLock
                    mCaptures.Remove(cap)
                End SyncLock
            End Try
            Return cap.ToString()
        End Function

        Private Sub ReadInput()
            Do
                Dim line = Console.In.ReadLine()
                SyncLock mQueue
                    If line Is Nothing Then mEOF = True Else mQueue.Enqueue(line)
                End SyncLock
                If line Is Nothing Then Exit Do
            Loop
        End Sub

        ' Lines run one after the other on a worker thread (off the UI thread, as page calls arrive);
        ' a line starting with ! runs at once even while the previous action is still running.
        Private Sub Dispatch()
            runOnUIThread(Sub()
                          End Sub)
            Dim worker As Thread = Nothing
            Do
                Dim line As String = Nothing
                Dim eof As Boolean
                SyncLock mQueue
                    If mQueue.Count > 0 Then line = mQueue.Peek()
                    eof = mEOF
                End SyncLock
                Dim busy = worker IsNot Nothing AndAlso worker.IsAlive
                If line IsNot Nothing AndAlso line.TrimStart().StartsWith("!") Then
                    SyncLock mQueue
                        mQueue.Dequeue()
                    End SyncLock
                    Print("> " & line)
                    Execute(line.TrimStart().Substring(1).Trim())
                ElseIf busy OrElse (line Is Nothing AndAlso Not eof) Then
                    Thread.Sleep(20)
                ElseIf line IsNot Nothing Then
                    SyncLock mQueue
                        mQueue.Dequeue()
                    End SyncLock
                    If line.Trim().Equals("quit", StringComparison.OrdinalIgnoreCase) Then Exit Do
                    Dim l = line
                    Print("> " & line)
                    worker = New Thread(Sub() Execute(l)) With {.IsBackground = True}
                    worker.Start()
                Else
                    Exit Do
                End If
            Loop
            ' A dialog open at the end of the input is printed before the host exits.
            runOnUIThread(Sub() WatchDialogs(Nothing, EventArgs.Empty))
            Dim ui = mUI
            If ui IsNot Nothing Then ui.BeginInvoke(New Action(Sub() Application.Exit()))
        End Sub

        Private Sub DoAction(line As String)
            If line = "" OrElse line.StartsWith("#") Then Return
            Dim sp = line.IndexOf(" "c)
            Dim cmd = If(sp < 0, line, line.Substring(0, sp)).ToLowerInvariant()
            Dim arg = If(sp < 0, "", line.Substring(sp + 1).Trim())
            Select Case cmd
                Case "help" : Print(Usage)
                Case "show" : PrintPage(arg.TrimStart("#"c))
                Case "set" : SetField(arg)
                Case "press" : Press(arg)
                Case "call" : CallFunction(arg)
                Case "link" : FollowLink(arg)
                Case "links" : PrintLinks(Integer.MaxValue)
                Case "go" : GoToPage(arg, True)
                Case "modal" : runOnUIThread(Sub() OpenModal(New Dictionary(Of String, Object) From {{"class", "player-link"}, {"playerID", Typed(arg)}}))
                Case "close" : runOnUIThread(AddressOf CloseModal)
                Case "answer"
                    SyncLock mAnswers
                        mAnswers.Enqueue(arg)
                    End SyncLock
                Case "sleep" : Thread.Sleep(CInt(Val(arg)))
                Case "dialog" : OnDialog(Sub(f) Print(DialogText(f)))
                Case "click" : OnDialog(Sub(f) ClickButton(f, arg))
                Case "type"
                    OnDialog(Sub(f)
                                 Dim box = AllControls(f).FirstOrDefault(Function(c) TypeOf c Is TextBox OrElse (TypeOf c Is ComboBox AndAlso DirectCast(c, ComboBox).DropDownStyle <> ComboBoxStyle.DropDownList))
                                 If box Is Nothing Then Print("the dialog has no text box") Else box.Text = arg
                             End Sub)
                Case "quit"
                    Dim ui = mUI
                    If ui IsNot Nothing Then ui.BeginInvoke(New Action(Sub() Application.Exit()))
                Case Else : Print("unknown action: " & line & vbLf & Usage)
            End Select
        End Sub

#End Region

#Region "WinForms dialogs"

        Private ReadOnly mSeenDialogs As New HashSet(Of Form)

        Private Function OpenDialog() As Form
            Return Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Visible AndAlso f.Modal)
        End Function

        Private Sub WatchDialogs(sender As Object, e As EventArgs)
            Try
                Dim f = OpenDialog()
                If f IsNot Nothing AndAlso mSeenDialogs.Add(f) Then Print(DialogText(f))
                mSeenDialogs.RemoveWhere(Function(d) d.IsDisposed OrElse Not d.Visible)
            Catch ex As InvalidOperationException
                ' The open forms changed while being read; the next tick looks again.
            End Try
        End Sub

        Private Sub OnDialog(a As Action(Of Form))
            Dim ui = mUI
            If ui Is Nothing Then Print("no dialog is open") : Return
            ui.BeginInvoke(New Action(Sub()
                                          Dim f = OpenDialog()
                                          If f Is Nothing Then Print("no dialog is open") Else a(f)
                                      End Sub))
        End Sub

        Private Shared Function AllControls(c As Control) As IEnumerable(Of Control)
            Return c.Controls.Cast(Of Control)().SelectMany(Function(x) {x}.Concat(AllControls(x)))
        End Function

        Private Shared Function DialogText(f As Form) As String
            Dim sb As New StringBuilder("dialog [" & f.Text & "]")
            ' Mono's message box paints its text instead of holding it in a label.
            Dim msg = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            If msg IsNot Nothing Then sb.Append(vbLf & "  " & CStr(msg.GetValue(f)))
            For Each c In AllControls(f).Where(Function(x) x.Visible AndAlso x.Text <> "" AndAlso Not TypeOf x Is Button)
                sb.Append(vbLf & "  " & c.Text)
            Next
            Dim buttons = AllControls(f).OfType(Of Button)().Where(Function(b) b.Visible).Select(Function(b) "[" & b.Text.Replace("&", "") & "]")
            Return sb.Append(vbLf & "  buttons: " & String.Join(" ", buttons)).ToString()
        End Function

        Private Sub ClickButton(f As Form, text As String)
            Dim b = AllControls(f).OfType(Of Button)().FirstOrDefault(Function(x) x.Visible AndAlso x.Text.Replace("&", "").Equals(text, StringComparison.OrdinalIgnoreCase))
            If b Is Nothing Then Print("the dialog has no button " & text) Else b.PerformClick()
        End Sub

#End Region

#Region "Pages, includes and the modal"

        Friend ReadOnly Property Root As String
            Get
                If mRoot Is Nothing Then
                    ' The entry assembly's folder; under a test runner whose folder has no app/, the test's own folder.
                    Dim entry = Assembly.GetEntryAssembly()
                    mRoot = If(entry IsNot Nothing, Path.GetDirectoryName(entry.Location), AppDomain.CurrentDomain.BaseDirectory)
                    If Not Directory.Exists(Path.Combine(mRoot, "app")) AndAlso Directory.Exists(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "app")) Then
                        mRoot = AppDomain.CurrentDomain.BaseDirectory
                    End If
                End If
                Return mRoot
            End Get
        End Property

        Private Shared Function PageName(page As String) As String
            Dim p = If(page, "").Trim().Replace("\"c, "/"c)
            If p.StartsWith("app://", StringComparison.OrdinalIgnoreCase) Then p = p.Substring(6)
            Do While p.StartsWith("/") OrElse p.StartsWith("./") OrElse p.StartsWith("../")
                p = p.Substring(p.IndexOf("/"c) + 1)
            Loop
            If p.StartsWith("html/", StringComparison.OrdinalIgnoreCase) Then p = p.Substring(5)
            Return p
        End Function

        Private Sub Navigate(page As String, linkArgs As Dictionary(Of String, Object))
            If mNavigating Then
                mPending = page
                Return
            End If
            mNavigating = True
            Dim shown As Boolean
            Try
                Do
                    shown = LoadPage(page, linkArgs) OrElse shown
                    page = mPending
                    mPending = Nothing
                    linkArgs = Nothing
                Loop While page IsNot Nothing
            Finally
                mNavigating = False
            End Try
            If shown Then PrintPage("")
        End Sub

        Private Function LoadPage(page As String, linkArgs As Dictionary(Of String, Object)) As Boolean
            Dim name = PageName(page)
            Dim query = ""
            Dim q = name.IndexOfAny("?#".ToCharArray())
            If q >= 0 Then
                query = name.Substring(q)
                name = name.Substring(0, q)
            End If
            Dim file = Path.Combine(Root, "app", "html", name.Replace("/"c, Path.DirectorySeparatorChar))
            If Not IO.File.Exists(file) Then
                Print("cannot open " & page & ": no view " & file)
                Return False
            End If
            Dim previous = TryCast(mPage, IPageHandler)
            If Not LeavePage() Then Return False

            Dim doc = IO.File.ReadAllText(file)
            Dim incNames As New List(Of String)
            For Each t In Tokenize(doc).Where(Function(x) Not x.Closing AndAlso x.Attrs.ContainsKey("data-include")).Reverse()
                Dim inc = t.Attrs("data-include")
                incNames.Insert(0, inc)
                Dim frag = Path.Combine(Root, "app", "html", inc & ".html")
                If IO.File.Exists(frag) Then doc = doc.Insert(t.EndPos, IO.File.ReadAllText(frag))
            Next
            Dim params = QueryParams(query)
            Dim baseName = Path.GetFileNameWithoutExtension(name)
            Dim handlerType = FindHandlerType(baseName)
            SyncLock mDocLock
                mPageName = name
                mDoc = doc
                mValues.Clear()
                mHidden.Clear()
                mNoted.Clear()
                mPage = Nothing
                mIncludes.Clear()
            End SyncLock
            If handlerType IsNot Nothing Then
                Safe(baseName & ".New", Sub() mPage = Activator.CreateInstance(handlerType))
            End If
            If linkArgs IsNot Nothing AndAlso mPage IsNot Nothing Then CallShowFromLink(mPage, previous, linkArgs)
            Dim bp = TryCast(mPage, BasePageHandler)
            If bp IsNot Nothing Then
                Safe(baseName & ".OnLoadStart", Sub() bp.OnLoadStart(Me, params))
                Safe(baseName & ".JavaScriptContextCreated", Sub() bp.JavaScriptContextCreated(Me))
            End If
            For Each inc In incNames.Distinct(StringComparer.OrdinalIgnoreCase)
                Dim it = FindHandlerType(inc)
                If it Is Nothing OrElse Not GetType(IPageIncludeHandler).IsAssignableFrom(it) Then Continue For
                Dim ih As IPageIncludeHandler = Nothing
                Safe(inc & ".New", Sub() ih = DirectCast(Activator.CreateInstance(it), IPageIncludeHandler))
                If ih Is Nothing Then Continue For
                SyncLock mDocLock
                    mIncludes.Add(ih)
                End SyncLock
                Safe(inc & ".OnLoadStart", Sub() ih.OnLoadStart(Me, New NameValueCollection))
                Safe(inc & ".JavaScriptContextCreated", Sub() ih.JavaScriptContextCreated(Me))
                Safe(inc & ".OnLoadEnd", Sub() ih.OnLoadEnd(Me, New NameValueCollection))
            Next
            If bp IsNot Nothing Then Safe(baseName & ".OnLoadEnd", Sub() bp.OnLoadEnd(Me, params))
            Return True
        End Function

        ''' <summary>QueryUnload and CloseDown on the page being left (and its includes); False when it refuses.</summary>
        Private Function LeavePage() As Boolean
            CloseModal()
            Dim bp = TryCast(mPage, BasePageHandler)
            If bp IsNot Nothing Then
                Dim cancel As Boolean
                Safe(PageLabel() & ".QueryUnload", Sub() bp.QueryUnload(Me, cancel))
                If cancel Then
                    Print(mPageName & " refuses to unload")
                    Return False
                End If
                Safe(PageLabel() & ".CloseDown", Sub() bp.CloseDown(Me))
            End If
            For Each ih As IPageIncludeHandler In mIncludes.ToArray()
                Safe(ih.GetType().Name & ".CloseDown", Sub() ih.CloseDown(Me))
            Next
            Return True
        End Function

        Private Sub OpenModal(attrs As Dictionary(Of String, Object))
            CloseModal()
            Dim t = FindHandlerType("playercard")
            If t Is Nothing OrElse Not GetType(IPageModal).IsAssignableFrom(t) Then
                Print("no playercard modal handler")
                Return
            End If
            Dim file = Path.Combine(Root, "app", "html", "playercard.html")
            Dim m As Object = Nothing
            Safe("playercard.New", Sub() m = Activator.CreateInstance(t))
            If m Is Nothing Then Return
            SyncLock mDocLock
                mModal = m
                mModalDoc = If(IO.File.Exists(file), IO.File.ReadAllText(file), "")
            End SyncLock
            CallShowFromLink(m, TryCast(mPage, IPageHandler), attrs)
            Safe("playercard.OnShow", Sub() DirectCast(m, IPageModal).OnShow(Me, TryCast(mPage, IPageHandler), Nothing))
            PrintPage("")
        End Sub

        Private Sub CloseModal()
            Dim m = TryCast(mModal, IPageModal)
            If m Is Nothing Then Return
            Safe("playercard.OnClose", Sub() m.OnClose(Me, TryCast(mPage, IPageHandler)))
            SyncLock mDocLock
                mModal = Nothing
                mModalDoc = Nothing
            End SyncLock
        End Sub

        ''' <summary>Hands a link's attributes to a handler's public OnShowFromLink(webui, page, attributes), if it has one.</summary>
        Private Function CallShowFromLink(target As Object, activePage As IPageHandler, attrs As Dictionary(Of String, Object)) As Boolean
            Dim mi = target.GetType().GetMethods(BindingFlags.Public Or BindingFlags.Instance).FirstOrDefault(
                Function(x) x.Name.Equals("OnShowFromLink", StringComparison.OrdinalIgnoreCase) AndAlso x.GetParameters().Length = 3)
            If mi Is Nothing Then Return False
            Safe(target.GetType().Name & ".OnShowFromLink", Sub() mi.Invoke(target, New Object() {Me, activePage, attrs}))
            Return True
        End Function

        Private Function PageLabel() As String
            Return If(mPage Is Nothing, mPageName, mPage.GetType().Name)
        End Function

        ''' <summary>The handler class named like the view (any case): in the entry assembly, then in loaded assemblies that use this library.</summary>
        Private Shared Function FindHandlerType(name As String) As Type
            For Each asm In HandlerAssemblies()
                Dim types As Type()
                Try
                    types = asm.GetTypes()
                Catch ex As ReflectionTypeLoadException
                    types = ex.Types.Where(Function(x) x IsNot Nothing).ToArray()
                End Try
                For Each t In types
                    If t.IsClass AndAlso Not t.IsAbstract AndAlso Not t.IsNested AndAlso t.Name.Equals(name, StringComparison.OrdinalIgnoreCase) AndAlso
                       (GetType(IPageHandler).IsAssignableFrom(t) OrElse GetType(IPageIncludeHandler).IsAssignableFrom(t) OrElse
                        GetType(IPageModal).IsAssignableFrom(t) OrElse GetType(ICustomPageBackground).IsAssignableFrom(t)) Then Return t
                Next
            Next
            Return Nothing
        End Function

        Private Shared Function HandlerAssemblies() As List(Of Assembly)
            Dim mine = GetType(WebUI).Assembly
            Dim list As New List(Of Assembly)
            Dim uses = Function(a As Assembly) a IsNot Nothing AndAlso a IsNot mine AndAlso
                           a.GetReferencedAssemblies().Any(Function(r) r.Name = mine.GetName().Name)
            Dim entry = Assembly.GetEntryAssembly()
            If uses(entry) Then list.Add(entry)
            For Each a In AppDomain.CurrentDomain.GetAssemblies()
                If Not list.Contains(a) AndAlso uses(a) Then list.Add(a)
            Next
            For Each a In list.ToArray()
                For Each r In a.GetReferencedAssemblies()
                    Try
                        Dim l = Assembly.Load(r)
                        If Not list.Contains(l) AndAlso uses(l) Then list.Add(l)
                    Catch
                    End Try
                Next
            Next
            Return list
        End Function

        Private Shared Function QueryParams(query As String) As NameValueCollection
            Dim nv As New NameValueCollection
            If query.StartsWith("?") Then
                For Each kv In query.Substring(1).Split("&"c)
                    Dim eq = kv.IndexOf("="c)
                    If eq > 0 Then nv.Add(Uri.UnescapeDataString(kv.Substring(0, eq)), Uri.UnescapeDataString(kv.Substring(eq + 1)))
                Next
            End If
            Return nv
        End Function

#End Region

#Region "Actions"

        Private Sub SetField(arg As String)
            Dim sp = arg.IndexOf(" "c)
            Dim id = If(sp < 0, arg, arg.Substring(0, sp)).TrimStart("#"c)
            Dim value = If(sp < 0, "", arg.Substring(sp + 1))
            If id = "" Then
                Print("usage: set <id> <value>")
                Return
            End If
            Dim f As Field
            SyncLock mDocLock
                f = AllFields().FirstOrDefault(Function(x) x.Id.Equals(id, StringComparison.OrdinalIgnoreCase))
                If f IsNot Nothing AndAlso f.IsCheck Then
                    mValues(id) = New String() {"true", "1", "on", "yes", "checked", "x"}.Contains(value.Trim().ToLowerInvariant())
                ElseIf f IsNot Nothing AndAlso f.Options.Count > 0 AndAlso Not f.Options.Any(Function(o) o.Key = value) Then
                    Dim o = f.Options.FirstOrDefault(Function(x) x.Value.Equals(value, StringComparison.OrdinalIgnoreCase))
                    mValues(id) = If(o.Key, value)
                Else
                    mValues(id) = value
                End If
            End SyncLock
            Print("set " & id & " = " & Show(mValues(id)) & If(f Is Nothing, " (not a field on the page: sent as an extra key)", ""))
        End Sub

        Private Sub Press(arg As String)
            Dim name = arg
            Dim extra As Dictionary(Of String, Object) = Nothing
            Dim n As Integer
            If Integer.TryParse(arg, n) Then
                Dim b = AllButtons()
                If n < 1 OrElse n > b.Count Then
                    Print("no button " & arg)
                    Return
                End If
                name = b(n - 1).Attrs("data-onclickfunc")
                extra = ButtonArgs(b(n - 1))
            Else
                Dim b = AllButtons().FirstOrDefault(Function(x) x.Attrs("data-onclickfunc").Equals(arg, StringComparison.OrdinalIgnoreCase))
                If b IsNot Nothing Then extra = ButtonArgs(b)
            End If
            Dim obj = FieldValues()
            If extra IsNot Nothing Then
                For Each kv In extra
                    obj(kv.Key) = kv.Value
                Next
            End If
            Dim target As Object = Nothing
            Dim mi = FindFunction("load" & name, 2, target)
            If mi Is Nothing Then mi = FindFunction(name, 2, target)
            If mi Is Nothing Then
                Print("no function load" & name & "(webui, jsonObj) on " & PageLabel())
                Return
            End If
            Invoke(target, mi, New Object() {Me, obj})
        End Sub

        Private Sub CallFunction(arg As String)
            Dim sp = arg.IndexOf(" "c)
            Dim name = If(sp < 0, arg, arg.Substring(0, sp))
            Dim rest = If(sp < 0, "", arg.Substring(sp + 1).Trim())
            Dim target As Object = Nothing
            Dim mi As MethodInfo
            Dim args As Object()
            Dim fieldId = If(rest = "", ArgField(name), Nothing)
            If fieldId IsNot Nothing Then
                mi = FindFunction(name, 1, target)
                args = New Object() {CStr(FieldValues()(fieldId))}
            ElseIf rest.StartsWith("{") Then
                mi = FindFunction(name, 2, target)
                Try
                    args = New Object() {Me, Json.Parse(rest)}
                Catch ex As Exception
                    Print("not a JSON object: " & ex.Message)
                    Return
                End Try
            ElseIf rest = "" Then
                mi = FindFunction(name, 0, target)
                args = New Object() {}
                If mi Is Nothing Then
                    mi = FindFunction(name, 2, target)
                    args = New Object() {Me, New Dictionary(Of String, Object)}
                End If
            Else
                mi = FindFunction(name, 1, target)
                args = New Object() {rest}
            End If
            If mi Is Nothing Then
                Print("no function " & name & " taking " & If(rest.StartsWith("{"), "(webui, jsonObj)", If(rest = "" AndAlso fieldId Is Nothing, "()", "(String)")) & " on " & PageLabel())
                Return
            End If
            Invoke(target, mi, args)
        End Sub

        Private Sub Invoke(target As Object, mi As MethodInfo, args As Object())
            Dim result As Object = Nothing
            Try
                result = mi.Invoke(target, args)
            Catch ex As TargetInvocationException
                PrintError(target.GetType().Name & "." & mi.Name, ex.InnerException)
                Return
            End Try
            If mi.ReturnType Is GetType(Void) Then Return
            If result Is Nothing Then
                Print(mi.Name & " returned nothing")
            ElseIf TypeOf result Is String Then
                Print(mi.Name & " returned: " & CStr(result))
            Else
                Dim text As String
                Try
                    text = Json.ToText(result)
                Catch
                    text = result.ToString()
                End Try
                Print(mi.Name & " returned: " & text)
            End If
        End Sub

        ''' <summary>The id of the field whose data-argfor names the function, as the page's script hands it that field's value.</summary>
        Private Function ArgField(name As String) As String
            SyncLock mDocLock
                Dim t = {mDoc, mModalDoc}.Where(Function(d) d IsNot Nothing).SelectMany(Function(d) Tokenize(d)).FirstOrDefault(
                    Function(x) x.Attrs.ContainsKey("id") AndAlso x.Attrs.ContainsKey("data-argfor") AndAlso
                                x.Attrs("data-argfor").Split(" "c).Contains(name, StringComparer.OrdinalIgnoreCase))
                Return If(t Is Nothing, Nothing, t.Attrs("id"))
            End SyncLock
        End Function

        ''' <summary>A public method of the page handler, else its includes, else the open modal.</summary>
        Private Function FindFunction(name As String, argc As Integer, ByRef target As Object) As MethodInfo
            Dim targets As New List(Of Object)
            SyncLock mDocLock
                If mPage IsNot Nothing Then targets.Add(mPage)
                targets.AddRange(mIncludes)
                If mModal IsNot Nothing Then targets.Add(mModal)
            End SyncLock
            For Each t In targets
                Dim mi = t.GetType().GetMethods(BindingFlags.Public Or BindingFlags.Instance).FirstOrDefault(
                    Function(x) x.Name.Equals(name, StringComparison.OrdinalIgnoreCase) AndAlso x.GetParameters().Length = argc AndAlso
                                (argc <> 2 OrElse x.GetParameters()(0).ParameterType.IsAssignableFrom(GetType(WebUI))))
                If mi IsNot Nothing Then
                    target = t
                    Return mi
                End If
            Next
            Return Nothing
        End Function

        Private Sub FollowLink(arg As String)
            Dim n As Integer
            Dim links = AllLinks()
            If Not Integer.TryParse(arg, n) OrElse n < 1 OrElse n > links.Count Then
                Print("no link " & arg)
                Return
            End If
            Dim l = links(n - 1)
            Dim attrs As New Dictionary(Of String, Object)
            For Each kv In l.Tag.Attrs
                attrs(kv.Key) = Typed(kv.Value)
            Next
            Select Case l.Kind
                Case "player" : runOnUIThread(Sub() OpenModal(attrs))
                Case "boxscore" : runOnUIThread(Sub() Navigate("boxscore.html", attrs))
                Case "staff"
                    If mPage Is Nothing OrElse Not CallShowFromLink(mPage, TryCast(mPage, IPageHandler), attrs) Then
                        Print("staff link " & Json.ToText(attrs) & ": nothing on " & PageLabel() & " takes it")
                    End If
                Case Else : GoToPage(l.Target, True)
            End Select
        End Sub

#End Region

#Region "Reading the page"

        Private Class TagInfo
            Public Name As String
            Public StartPos As Integer
            Public EndPos As Integer
            Public Closing As Boolean
            Public SelfClosing As Boolean
            Public Attrs As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        End Class

        Private Class Field
            Public Id As String
            Public IsCheck As Boolean
            Public Value As String
            Public Options As New List(Of KeyValuePair(Of String, String))
        End Class

        Private Class LinkInfo
            Public Kind As String
            Public Target As String
            Public Tag As TagInfo
            Public Text As String
        End Class

        Private Shared Function Tokenize(doc As String, Optional start As Integer = 0, Optional untilClosed As Boolean = False) As List(Of TagInfo)
            Dim list As New List(Of TagInfo)
            Dim depth As Integer
            Dim m = TagRx.Match(doc, start)
            Do While m.Success
                If m.Groups(2).Success Then
                    Dim t As New TagInfo With {.Name = m.Groups(2).Value.ToLowerInvariant(), .StartPos = m.Index, .EndPos = m.Index + m.Length,
                                               .Closing = m.Groups(1).Value = "/", .SelfClosing = m.Groups(3).Value.TrimEnd().EndsWith("/")}
                    For Each a As Match In AttrRx.Matches(m.Groups(3).Value)
                        Dim v = If(a.Groups(2).Success, a.Groups(2).Value, If(a.Groups(3).Success, a.Groups(3).Value, a.Groups(4).Value))
                        If Not t.Attrs.ContainsKey(a.Groups(1).Value) Then t.Attrs(a.Groups(1).Value) = Net.WebUtility.HtmlDecode(v)
                    Next
                    list.Add(t)
                    If untilClosed AndAlso t.Name = list(0).Name AndAlso Not t.SelfClosing AndAlso Not VoidTags.Contains(t.Name) Then
                        depth += If(t.Closing, -1, 1)
                        If depth <= 0 Then Exit Do
                    ElseIf untilClosed AndAlso list.Count = 1 Then
                        Exit Do
                    End If
                    If Not t.Closing AndAlso (t.Name = "script" OrElse t.Name = "style") Then
                        Dim e = doc.IndexOf("</" & t.Name, t.EndPos, StringComparison.OrdinalIgnoreCase)
                        If e < 0 Then Exit Do
                        m = TagRx.Match(doc, e)
                        Continue Do
                    End If
                End If
                m = m.NextMatch()
            Loop
            Return list
        End Function

        ''' <summary>Index in tags of the end tag matching tags(i), or -1 (void, self-closing or unclosed).</summary>
        Private Shared Function CloseOf(tags As List(Of TagInfo), i As Integer) As Integer
            Dim t = tags(i)
            If t.Closing OrElse t.SelfClosing OrElse VoidTags.Contains(t.Name) Then Return -1
            Dim depth = 1
            For j = i + 1 To tags.Count - 1
                If tags(j).Name = t.Name Then
                    If tags(j).Closing Then
                        depth -= 1
                        If depth = 0 Then Return j
                    ElseIf Not tags(j).SelfClosing Then
                        depth += 1
                    End If
                End If
            Next
            Return -1
        End Function

        ' Finds the element's start tag by its id, then walks the tags after it only as far as its end tag,
        ' so that writing into a large page does not read the whole page.
        Private Shared Function Replace(ByRef doc As String, id As String, content As String, append As Boolean) As Boolean
            Dim idRx As New Regex("<[a-zA-Z][^<>]*?\sid\s*=\s*(""" & Regex.Escape(id) & """|'" & Regex.Escape(id) & "'|" & Regex.Escape(id) & "(?=[\s/>]))")
            Dim m = idRx.Match(doc)
            Do While m.Success
                Dim tags = Tokenize(doc, m.Index, True)
                If tags.Count > 0 AndAlso tags(0).Attrs.ContainsKey("id") AndAlso tags(0).Attrs("id") = id Then
                    Dim c = CloseOf(tags, 0)
                    If c < 0 Then
                        If VoidTags.Contains(tags(0).Name) Then Return True
                        doc = doc.Insert(tags(0).EndPos, content)
                    ElseIf append Then
                        doc = doc.Insert(tags(c).StartPos, content)
                    Else
                        doc = doc.Substring(0, tags(0).EndPos) & content & doc.Substring(tags(c).StartPos)
                    End If
                    Return True
                End If
                m = m.NextMatch()
            Loop
            Return False
        End Function

        Private Shared Function Fields(tags As List(Of TagInfo), doc As String) As List(Of Field)
            Dim list As New List(Of Field)
            For i = 0 To tags.Count - 1
                Dim t = tags(i)
                If t.Closing OrElse Not t.Attrs.ContainsKey("id") Then Continue For
                Dim type = If(t.Attrs.ContainsKey("type"), t.Attrs("type").ToLowerInvariant(), "")
                Dim f As New Field With {.Id = t.Attrs("id")}
                Select Case t.Name
                    Case "input"
                        If type = "button" OrElse type = "submit" OrElse type = "reset" OrElse type = "image" Then Continue For
                        f.IsCheck = type = "checkbox" OrElse type = "radio"
                        f.Value = If(f.IsCheck, CStr(t.Attrs.ContainsKey("checked")), If(t.Attrs.ContainsKey("value"), t.Attrs("value"), ""))
                    Case "textarea"
                        Dim c = CloseOf(tags, i)
                        f.Value = If(c < 0, "", Net.WebUtility.HtmlDecode(doc.Substring(t.EndPos, tags(c).StartPos - t.EndPos)))
                    Case "select"
                        Dim c = CloseOf(tags, i)
                        Dim selected As String = Nothing
                        For j = i + 1 To If(c < 0, tags.Count - 1, c - 1)
                            If tags(j).Name <> "option" OrElse tags(j).Closing Then Continue For
                            Dim textEnd = If(j + 1 < tags.Count, tags(j + 1).StartPos, doc.Length)
                            Dim text = Net.WebUtility.HtmlDecode(doc.Substring(tags(j).EndPos, textEnd - tags(j).EndPos)).Trim()
                            Dim val = If(tags(j).Attrs.ContainsKey("value"), tags(j).Attrs("value"), text)
                            f.Options.Add(New KeyValuePair(Of String, String)(val, text))
                            If selected Is Nothing AndAlso tags(j).Attrs.ContainsKey("selected") Then selected = val
                        Next
                        f.Value = If(selected, If(f.Options.Count > 0, f.Options(0).Key, ""))
                    Case Else
                        Continue For
                End Select
                list.Add(f)
            Next
            Return list
        End Function

        Private Function AllFields() As List(Of Field)
            SyncLock mDocLock
                Dim list = Fields(Tokenize(mDoc), mDoc)
                If mModalDoc IsNot Nothing Then list.AddRange(Fields(Tokenize(mModalDoc), mModalDoc))
                Return list
            End SyncLock
        End Function

        ''' <summary>The JSON object a button sends: every field by id (checkbox Boolean, integer Integer, else String) and the keys set by hand.</summary>
        Private Function FieldValues() As Dictionary(Of String, Object)
            Dim obj As New Dictionary(Of String, Object)
            SyncLock mDocLock
                For Each f In AllFields()
                    Dim v As Object = Nothing
                    If Not mValues.TryGetValue(f.Id, v) Then v = f.Value
                    obj(f.Id) = If(f.IsCheck, CBool(v), Typed(CStr(v)))
                Next
                For Each kv In mValues
                    If Not obj.ContainsKey(kv.Key) Then obj(kv.Key) = If(TypeOf kv.Value Is String, Typed(CStr(kv.Value)), kv.Value)
                Next
            End SyncLock
            Return obj
        End Function

        Private Shared Function Typed(s As String) As Object
            Dim i As Integer
            If Integer.TryParse(s, Globalization.NumberStyles.AllowLeadingSign, Globalization.CultureInfo.InvariantCulture, i) Then Return i
            Return s
        End Function

        Private Function AllButtons() As List(Of TagInfo)
            SyncLock mDocLock
                Dim docs = {mDoc, mModalDoc}
                Return docs.Where(Function(d) d IsNot Nothing).SelectMany(Function(d) Tokenize(d)).
                    Where(Function(t) Not t.Closing AndAlso t.Attrs.ContainsKey("data-onclickfunc")).ToList()
            End SyncLock
        End Function

        Private Shared Function ButtonArgs(t As TagInfo) As Dictionary(Of String, Object)
            Dim a As String = Nothing
            If Not t.Attrs.TryGetValue("data-args", a) OrElse a.Trim() = "" Then Return Nothing
            Return TryCast(Json.Parse(a), Dictionary(Of String, Object))
        End Function

        Private Function AllLinks() As List(Of LinkInfo)
            Dim list As New List(Of LinkInfo)
            SyncLock mDocLock
                For Each d In {mDoc, mModalDoc}
                    If d Is Nothing Then Continue For
                    Dim tags = Tokenize(d)
                    For i = 0 To tags.Count - 1
                        Dim t = tags(i)
                        If t.Closing Then Continue For
                        Dim cls = If(t.Attrs.ContainsKey("class"), " " & t.Attrs("class").ToLowerInvariant() & " ", "")
                        Dim l As New LinkInfo With {.Tag = t}
                        If cls.Contains(" player-link ") Then
                            l.Kind = "player"
                        ElseIf cls.Contains(" boxscore-link ") Then
                            l.Kind = "boxscore"
                        ElseIf cls.Contains(" nonplayer-link ") Then
                            l.Kind = "staff"
                        ElseIf t.Name = "a" AndAlso t.Attrs.ContainsKey("href") Then
                            Dim h = t.Attrs("href").Trim()
                            If h = "" OrElse h.StartsWith("#") OrElse h.StartsWith("javascript:", StringComparison.OrdinalIgnoreCase) OrElse
                               h.StartsWith("http", StringComparison.OrdinalIgnoreCase) OrElse h.StartsWith("mailto:", StringComparison.OrdinalIgnoreCase) Then Continue For
                            l.Kind = "page"
                            l.Target = h
                        Else
                            Continue For
                        End If
                        Dim c = CloseOf(tags, i)
                        l.Text = If(c < 0, "", ToText(d.Substring(t.EndPos, tags(c).StartPos - t.EndPos)).Replace(vbLf, " "))
                        list.Add(l)
                    Next
                Next
            End SyncLock
            Return list
        End Function

#End Region

#Region "Printing"

        Friend Sub Print(text As String)
            SyncLock mOutLock
                Console.Out.WriteLine(text)
                Console.Out.Flush()
                For Each c In mCaptures
                    c.AppendLine(text)
                Next
            End SyncLock
        End Sub

        Private Sub Note(text As String)
            Dim first As Boolean
            SyncLock mDocLock
                first = mNoted.Add(text)
            End SyncLock
            If first Then Print("note: " & text)
        End Sub

        Private Sub PrintError(where As String, ex As Exception)
            Dim lines = ex.ToString().Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
            Print("error" & If(where = "", "", " in " & where) & ": " & String.Join(vbLf, lines.Take(12)))
        End Sub

        Private Sub Safe(where As String, a As Action)
            Try
                a()
            Catch ex As TargetInvocationException
                PrintError(where, ex.InnerException)
            Catch ex As Exception
                PrintError(where, ex)
            End Try
        End Sub

        Private Shared Function Show(v As Object) As String
            If TypeOf v Is String Then Return """" & CStr(v) & """"
            Return Convert.ToString(v)
        End Function

        Private Shared Function Clip(s As String, max As Integer) As String
            Return If(s.Length <= max, s, s.Substring(0, max) & " ... (" & (s.Length - max) & " more chars)")
        End Function

        ''' <summary>HTML to readable text: cells split by " | ", rows and blocks on their own lines.</summary>
        Private Shared Function ToText(fragment As String) As String
            Dim s = Regex.Replace(fragment, "<(script|style|select)\b.*?</\1\s*>", "", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
            s = Regex.Replace(s, "<!--.*?-->", "", RegexOptions.Singleline)
            s = Regex.Replace(s, "</(td|th)\s*>", " | ", RegexOptions.IgnoreCase)
            s = Regex.Replace(s, "<br\s*/?>|</(tr|p|div|li|h[1-6]|table|ul|ol)\s*>", vbLf, RegexOptions.IgnoreCase)
            s = Regex.Replace(s, "<[^>]*>", "")
            s = Net.WebUtility.HtmlDecode(s)
            Dim lines = s.Split(ChrW(10)).Select(Function(l) Regex.Replace(l, "\s+", " ").Trim().TrimEnd("|"c).Trim()).Where(Function(l) l <> "")
            Return String.Join(vbLf, lines)
        End Function

        ''' <summary>Prints the page (or, with an id, that element in full).</summary>
        Private Sub PrintPage(onlyId As String)
            Dim sb As New StringBuilder
            SyncLock mDocLock
                If onlyId <> "" Then
                    Dim found = False
                    For Each d In {mModalDoc, mDoc}
                        If d Is Nothing OrElse found Then Continue For
                        Dim tags = Tokenize(d)
                        For i = 0 To tags.Count - 1
                            Dim v As String = Nothing
                            If tags(i).Closing OrElse Not tags(i).Attrs.TryGetValue("id", v) OrElse Not v.Equals(onlyId, StringComparison.OrdinalIgnoreCase) Then Continue For
                            Dim c = CloseOf(tags, i)
                            sb.AppendLine("#" & v & ":" & vbLf & If(c < 0, "", ToText(d.Substring(tags(i).EndPos, tags(c).StartPos - tags(i).EndPos))))
                            found = True
                            Exit For
                        Next
                    Next
                    If Not found Then sb.AppendLine("no element #" & onlyId)
                Else
                    Dim bg = ""
                    Dim cb = TryCast(mPage, ICustomPageBackground)
                    If cb IsNot Nothing Then
                        Try
                            bg = cb.GetBackgroundURL()
                        Catch
                        End Try
                    End If
                    sb.AppendLine("=== page " & mPageName & If(mPage Is Nothing, " (no handler)", " (handler " & mPage.GetType().Name & ")") &
                                  If(String.IsNullOrEmpty(bg), "", "  background " & bg))
                    If ToText(mCenter) <> "" OrElse mRight <> "" Then sb.AppendLine("window: " & ToText(mCenter) & If(mRight <> "", " | " & mRight, ""))
                    AppendElements(sb, mDoc)
                    If mModalDoc IsNot Nothing Then
                        sb.AppendLine("=== modal playercard")
                        AppendElements(sb, mModalDoc)
                    End If
                    Dim fv = FieldValues()
                    For Each f In AllFields()
                        Dim opts = If(f.Options.Count = 0, "", "  options: " & String.Join(", ", f.Options.Take(40).Select(Function(o) If(o.Key = o.Value, o.Key, o.Key & "=" & o.Value))) & If(f.Options.Count > 40, ", ...", ""))
                        sb.AppendLine("field " & f.Id & " = " & Show(fv(f.Id)) & opts)
                    Next
                    Dim n = 0
                    For Each b In AllButtons()
                        n += 1
                        sb.AppendLine("button [" & n & "] " & b.Attrs("data-onclickfunc") & If(b.Attrs.ContainsKey("data-args"), " " & b.Attrs("data-args"), ""))
                    Next
                    If mScripts.Count > 0 Then
                        sb.AppendLine("scripts run: " & String.Join(" ; ", mScripts.Skip(Math.Max(0, mScripts.Count - 10)).Select(Function(x) Clip(x, 120))) &
                                      If(mScripts.Count > 10, " (and " & (mScripts.Count - 10) & " before)", ""))
                        mScripts.Clear()
                    End If
                End If
            End SyncLock
            If onlyId = "" Then
                Print(sb.ToString().TrimEnd())
                PrintLinks(40)
            Else
                Print(sb.ToString().TrimEnd())
            End If
        End Sub

        ''' <summary>One entry per element with an id: its text without the parts of nested elements that have their own id.</summary>
        Private Sub AppendElements(sb As StringBuilder, doc As String)
            Dim tags = Tokenize(doc)
            For i = 0 To tags.Count - 1
                Dim id As String = Nothing
                Dim t = tags(i)
                If t.Closing OrElse Not t.Attrs.TryGetValue("id", id) OrElse t.Name = "select" OrElse t.Name = "textarea" Then Continue For
                Dim c = CloseOf(tags, i)
                If c < 0 Then Continue For
                Dim inner As New StringBuilder
                Dim pos = t.EndPos
                Dim j = i + 1
                Do While j < c
                    If Not tags(j).Closing AndAlso tags(j).Attrs.ContainsKey("id") AndAlso CloseOf(tags, j) > 0 Then
                        Dim cj = CloseOf(tags, j)
                        inner.Append(doc, pos, tags(j).StartPos - pos).Append(vbLf)
                        pos = tags(cj).EndPos
                        j = cj + 1
                    Else
                        j += 1
                    End If
                Loop
                inner.Append(doc, pos, tags(c).StartPos - pos)
                Dim text = ToText(inner.ToString())
                If text = "" Then Continue For
                Dim lines = text.Split(ChrW(10))
                Dim head = "#" & id & If(mHidden.Contains(id), " (hidden)", "") & ": "
                If lines.Length = 1 Then
                    sb.AppendLine(head & Clip(lines(0), 300))
                Else
                    sb.AppendLine(head)
                    For Each l In lines.Take(15)
                        sb.AppendLine("    " & Clip(l, 200))
                    Next
                    If lines.Length > 15 Then sb.AppendLine("    ... (" & (lines.Length - 15) & " more lines: show #" & id & ")")
                End If
            Next
        End Sub

        Private Sub PrintLinks(max As Integer)
            Dim links = AllLinks()
            Dim sb As New StringBuilder
            For n = 1 To Math.Min(links.Count, max)
                Dim l = links(n - 1)
                Dim what As String
                Select Case l.Kind
                    Case "player" : what = "player " & AttrOf(l, "playerID")
                    Case "boxscore" : what = "boxscore " & AttrOf(l, "boxscoreID")
                    Case "staff" : what = "staff " & AttrOf(l, "nonplayerID")
                    Case Else : what = "page " & l.Target
                End Select
                sb.AppendLine("link [" & n & "] " & what & " """ & Clip(l.Text, 60) & """")
            Next
            If links.Count > max Then sb.AppendLine("... (" & (links.Count - max) & " more links: links)")
            If sb.Length > 0 Then Print(sb.ToString().TrimEnd())
        End Sub

        Private Shared Function AttrOf(l As LinkInfo, name As String) As String
            Dim v As String = Nothing
            Return If(l.Tag.Attrs.TryGetValue(name, v), v, "?")
        End Function

        Friend Function NextAnswer() As String
            SyncLock mAnswers
                If mAnswers.Count > 0 Then Return mAnswers.Dequeue()
            End SyncLock
            Return Nothing
        End Function

#End Region

    End Class

    ''' <summary>The OS services of the framework. promptForFile takes its answer from a prior "answer" action (none: cancel, "").</summary>
    Public Class WebUIOS
        Private ReadOnly mHost As WebUI

        Friend Sub New(host As WebUI)
            mHost = host
        End Sub

        Public Function promptForFile(title As String, filterName As String, pattern As String, initialDir As String) As String
            Dim a = mHost.NextAnswer()
            mHost.Print("file prompt: " & title & " (" & filterName & " " & pattern & ", in " & initialDir & ") -> " & If(String.IsNullOrEmpty(a), "cancelled (give a path first with: answer <path>)", a))
            Return If(a, "")
        End Function
    End Class

    ''' <summary>Sound: printed, never played; never throws.</summary>
    Public Class WebUIAudio
        Private ReadOnly mHost As WebUI

        Friend Sub New(host As WebUI)
            mHost = host
        End Sub

        Public Sub play(relPath As String, [loop] As Boolean)
            Try
                mHost.Print("audio: " & relPath & If([loop], " (loop)", ""))
            Catch
            End Try
        End Sub
    End Class

End Namespace
