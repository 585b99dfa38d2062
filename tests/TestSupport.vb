Imports System.Reflection
Imports System.Threading

' The forms share one display and one registry, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Helpers for driving the program's forms from a test: pumping their messages, answering the modal
''' dialogs they open, and reaching the controls they keep private.
''' </summary>
Friend Module TestSupport

    ''' <summary>
    ''' Processes the window messages of this thread until the condition holds or the time is up.
    ''' </summary>
    Public Function WaitUntil(condition As Func(Of Boolean), Optional timeoutMs As Integer = 10000) As Boolean
        Dim watch As Diagnostics.Stopwatch = Diagnostics.Stopwatch.StartNew()
        Do
            Application.DoEvents()
            If condition() Then Return True
            Thread.Sleep(20)
        Loop While watch.ElapsedMilliseconds < timeoutMs
        Application.DoEvents()
        Return condition()
    End Function

    Public Sub Pump(milliseconds As Integer)
        WaitUntil(Function() False, milliseconds)
    End Sub

    ''' <summary>
    ''' The main window as Main starts it, without the message loop, once both screens are loaded in it.
    ''' </summary>
    Public Function OpenMain() As URLManager.frmMain
        Dim main As New URLManager.frmMain()
        main.Show()
        Assert.True(WaitUntil(Function() main.MdiChildren.Length = 2))
        Return main
    End Function

    ''' <summary>
    ''' While the returned object is alive, every modal dialog that opens is handed to the handler,
    ''' which answers it (returning True) or leaves it (False). The handler runs on this thread, from
    ''' inside the dialog's own message loop.
    ''' </summary>
    Public Function AnswerDialogs(handler As Func(Of Form, Boolean)) As IDisposable
        Dim answered As New HashSet(Of Form)
        Dim timer As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   For Each dialog As Form In Application.OpenForms.Cast(Of Form).ToList()
                                       If dialog.Modal AndAlso dialog.Visible AndAlso Not answered.Contains(dialog) AndAlso handler(dialog) Then answered.Add(dialog)
                                   Next
                               End Sub
        timer.Start()
        Return timer
    End Function

    ''' <summary>
    ''' Answers message boxes with the button of that text, and records their messages.
    ''' </summary>
    Public Function AnswerMessageBoxes(buttonText As String, Optional messages As List(Of String) = Nothing) As IDisposable
        Return AnswerDialogs(Function(dialog)
                                 If dialog.GetType().Name <> "MessageBoxForm" Then Return False
                                 If messages IsNot Nothing Then messages.Add(MessageBoxText(dialog))
                                 ClickButton(dialog, buttonText)
                                 Return True
                             End Function)
    End Function

    Public Function MessageBoxText(dialog As Form) As String
        Dim field As FieldInfo = dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        Return If(field Is Nothing, dialog.Text, CStr(field.GetValue(dialog)))
    End Function

    Public Sub ClickButton(container As Control, buttonText As String)
        Dim button As Button = AllControls(container).OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = buttonText)
        button.PerformClick()
    End Sub

    Public Function AllControls(container As Control) As IEnumerable(Of Control)
        Return container.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

    ''' <summary>
    ''' A member of the object (field, property or WithEvents control) whatever its access.
    ''' </summary>
    Public Function Member(Of T)(target As Object, name As String) As T
        Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic
        Dim type As Type = If(TypeOf target Is Type, DirectCast(target, Type), target.GetType())
        Dim instance As Object = If(TypeOf target Is Type, Nothing, target)
        While type IsNot Nothing
            Dim prop As PropertyInfo = type.GetProperty(name, flags Or BindingFlags.DeclaredOnly)
            If prop IsNot Nothing Then Return CType(prop.GetValue(instance), T)
            Dim field As FieldInfo = type.GetField(name, flags Or BindingFlags.DeclaredOnly)
            If field IsNot Nothing Then Return CType(field.GetValue(instance), T)
            type = type.BaseType
        End While
        Throw New MissingMemberException(name)
    End Function

    ''' <summary>
    ''' Calls a method of the object whatever its access.
    ''' </summary>
    Public Function CallMember(target As Object, name As String, ParamArray args As Object()) As Object
        Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic
        Dim type As Type = If(TypeOf target Is Type, DirectCast(target, Type), target.GetType())
        Dim method As MethodInfo = type.GetMethods(flags).First(Function(m) m.Name = name AndAlso m.GetParameters().Length = args.Length)
        Return method.Invoke(If(TypeOf target Is Type, Nothing, target), args)
    End Function

    ''' <summary>
    ''' A new empty folder under the system's temporary folder.
    ''' </summary>
    Public Function NewTempFolder() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "urlmanager-tests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function
End Module
