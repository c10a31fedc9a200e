Imports System.Reflection
Imports Npgsql

''' <summary>Answers the dialogs that a job opens, in order, from a timer of the test's own message loop.</summary>
Public Class Ui
    ''' <summary>
    ''' Only the head entry is ever tested. A dialog that doesn't fit it waits, and the entries
    ''' behind it are never tried.
    ''' </summary>
    Private Shared ReadOnly pending As New Queue(Of Tuple(Of Func(Of Form, Boolean), Action(Of Form)))
    ''' <summary>
    ''' Forms whose answer is running or that are being closed. Tick skips them, so no form gets two
    ''' answers at once.
    ''' </summary>
    Private Shared ReadOnly handled As New HashSet(Of Form)
    ''' <summary>
    ''' A Windows Forms timer ticks on the UI thread, so it keeps firing inside each modal dialog's
    ''' message loop.
    ''' </summary>
    Private Shared timer As Timer
    ''' <summary>
    ''' Date.MaxValue means no unmatched dialog is waiting.
    ''' </summary>
    Private Shared unexpectedSince As Date
    Public Shared ReadOnly Messages As New List(Of String)
    Public Shared ReadOnly Unexpected As New List(Of String)

    ''' <summary>
    ''' Resets every shared list and the timer before each test, so answers left from one test never
    ''' reach the next.
    ''' </summary>
    Public Shared Sub Start()
        pending.Clear()
        handled.Clear()
        Messages.Clear()
        Unexpected.Clear()
        unexpectedSince = Date.MaxValue
        If timer IsNot Nothing Then timer.Dispose()
        timer = New Timer With {.Interval = 50}
        AddHandler timer.Tick, AddressOf Tick
        timer.Start()
    End Sub

    ''' <summary>The next dialog that fits is answered by act.</summary>
    Public Shared Sub Answer(fits As Func(Of Form, Boolean), act As Action(Of Form))
        pending.Enqueue(Tuple.Create(fits, act))
    End Sub
    Public Shared Sub Answer(Of T As Form)(act As Action(Of T))
        ' Fits by form type and passes the form to act already cast to T.
        Answer(Function(f) TypeOf f Is T, Sub(f) act(DirectCast(f, T)))
    End Sub

    Public Shared Function Find(Of T As Control)(parent As Control, name As String) As T
        ' Searches all descendants. First throws when no control has the name, and DirectCast
        ' throws when the control has another type.
        Return DirectCast(parent.Controls.Find(name, True).First(), T)
    End Function
    ''' <summary>
    ''' A property is tried first, then a field. If neither exists, GetField returns Nothing and the
    ''' call fails.
    ''' </summary>
    Public Shared Function Field(Of T)(target As Object, name As String) As T
        Dim flags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
        Dim p = target.GetType().GetProperty(name, flags)
        If p IsNot Nothing Then Return DirectCast(p.GetValue(target), T)
        Return DirectCast(target.GetType().GetField(name, flags Or BindingFlags.FlattenHierarchy).GetValue(target), T)
    End Function

    Private Shared Function IsMessageBox(f As Form) As Boolean
        Return f.GetType().Name.Contains("MessageBox")
    End Function

    ''' <summary>The next message box: its text is kept in Messages, and it closes with result.</summary>
    Public Shared Sub Msg(result As DialogResult)
        Answer(AddressOf IsMessageBox, Sub(f)
                                           ' The text kept is the box's direct child controls'
                                           ' texts joined by spaces, followed by the message text.
                                           Messages.Add(String.Join(" ", f.Controls.Cast(Of Control).Select(Function(c) c.Text)) & " " & MessageText(f))
                                           f.DialogResult = result
                                       End Sub)
    End Sub
    Private Shared Function MessageText(f As Form) As String
        Dim fi = f.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
        ' Falls back to the form caption when the box has no such private field.
        Return If(fi Is Nothing, f.Text, CStr(fi.GetValue(f)))
    End Function

    ''' <summary>The next text prompt gets text, or Cancel when text is Nothing.</summary>
    Public Shared Sub Input(text As String)
        ' Fits any dialog that contains a tbInput control.
        Answer(Function(f) f.Controls.Find("tbInput", True).Any(), Sub(f)
                                                                      Find(Of TextBox)(f, "tbInput").Text = text
                                                                      f.DialogResult = If(text Is Nothing, DialogResult.Cancel, DialogResult.OK)
                                                                  End Sub)
    End Sub

    ''' <summary>The next shop selection ticks these shops, or is cancelled when none is given.</summary>
    Public Shared Sub Shops(ParamArray names As String())
        Answer(Function(f) f.Controls.Find("lstElem", True).Any(), Sub(f)
                                                                      Dim lst = Find(Of CheckedListBox)(f, "lstElem")
                                                                      For i = 0 To lst.Items.Count - 1
                                                                          ' Items are matched by their text. Names that aren't
                                                                          ' in the list simply go unticked.
                                                                          lst.SetItemChecked(i, names.Contains(CStr(lst.Items(i))))
                                                                      Next
                                                                      f.DialogResult = If(names.Length = 0, DialogResult.Cancel, DialogResult.OK)
                                                                  End Sub)
    End Sub

    ''' <summary>The next period dialog gets these dates, or is cancelled.</summary>
    Public Shared Sub Dates(d1 As Date, d2 As Date, Optional ok As Boolean = True)
        Answer(Of Syvoza.slTools.frmEnterDates)(Sub(f)
                                                     f.StartDate = d1
                                                     f.EndDate = d2
                                                     f.DialogResult = If(ok, DialogResult.OK, DialogResult.Cancel)
                                                 End Sub)
    End Sub

    Private Shared Sub Tick(sender As Object, e As EventArgs)
        ' A dialog counts as open when it is visible and modal, has no DialogResult yet, and isn't
        ' already being answered or closed.
        Dim open = Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible AndAlso f.Modal AndAlso f.DialogResult = DialogResult.None AndAlso Not handled.Contains(f)).ToList()
        If open.Count = 0 Then unexpectedSince = Date.MaxValue : Return
        ' The last open form is taken as the innermost dialog.
        Dim top = open.Last()
        If pending.Count > 0 AndAlso pending.Peek().Item1.Invoke(top) Then
            handled.Add(top)
            Dim act = pending.Dequeue().Item2
            ' Posted, not run in the tick: an answer may open another dialog, which this timer answers too.
            top.BeginInvoke(New MethodInvoker(Sub()
                                                  Try
                                                      act(top)
                                                      ' Leaving handled afterwards lets a later queue
                                                      ' entry answer the same form if act left it open.
                                                      handled.Remove(top)
                                                  Catch ex As Exception
                                                      ' A failed answer is reported by the test, and its dialog is closed.
                                                      Unexpected.Add(top.Text & ": " & ex.ToString())
                                                      ' Checking Visible avoids setting a result on a
                                                      ' dialog that act already closed.
                                                      If top.Visible Then top.DialogResult = DialogResult.Cancel
                                                  End Try
                                              End Sub))
            Return
        End If
        ' A dialog that no answer fits is noted and closed after a while, so that the test ends.
        If unexpectedSince = Date.MaxValue Then unexpectedSince = Now
        ' An unmatched dialog gets 5 seconds. The wait restarts only after a dialog is closed here
        ' or once no dialog is open.
        If (Now - unexpectedSince).TotalSeconds > 5 Then
            ' Marked as handled so that the same form isn't caught again while it closes.
            handled.Add(top)
            Unexpected.Add(top.GetType().Name & ": " & top.Text & " " & If(IsMessageBox(top), MessageText(top), ""))
            top.DialogResult = DialogResult.Cancel
            unexpectedSince = Date.MaxValue
        End If
    End Sub
End Class

''' <summary>The test database: emptied before each test, filled by the test's own rows.</summary>
Public Class Db
    Public Shared ReadOnly Property Cx As String
        Get
            ' Uses the same connection string as the application under test.
            Return Syvoza.slConnect.defs.gDBConfigMgr.cxString
        End Get
    End Property
    Public Shared Sub Exec(sql As String, ParamArray args As Object())
        Using c As New NpgsqlConnection(Cx), cmd As New NpgsqlCommand(sql, c)
            c.Open()
            For i = 0 To args.Length - 1
                cmd.Parameters.AddWithValue("p" & i, args(i))
            Next
            cmd.ExecuteNonQuery()
        End Using
    End Sub
    ''' <summary>
    ''' Each row is returned as an array of raw column values, in select order, with DBNull.Value
    ''' for SQL NULL.
    ''' </summary>
    Public Shared Function Rows(sql As String) As List(Of Object())
        Dim l As New List(Of Object())
        Using c As New NpgsqlConnection(Cx), cmd As New NpgsqlCommand(sql, c)
            c.Open()
            Using rd = cmd.ExecuteReader()
                While rd.Read()
                    Dim vals(rd.FieldCount - 1) As Object
                    rd.GetValues(vals)
                    l.Add(vals)
                End While
            End Using
        End Using
        Return l
    End Function
    Public Shared Sub Clear()
        ' RESTART IDENTITY restarts the serial ids, so each test's first inserted rows get ids 1,
        ' 2 and so on. The tests rely on this, for example Lyon being shop 1.
        Exec("TRUNCATE critere, categories, couleurs, fournmags, models, mod_crits, articles, stockmags, es_accessoires, objectif, statmags, " &
             "statventes, caisse, tickets, vendeurs, statvendeurs, es_casieges, es_salaires, es_bons, es_bonlignes RESTART IDENTITY")
    End Sub
End Class

''' <summary>Each test starts on an empty database, with the dialogs' answers queued by the test.</summary>
<Apartment(Threading.ApartmentState.STA)>
Public MustInherit Class JobTest
    ''' <summary>
    ''' The database is emptied before the timer starts, so no dialog can be answered against the
    ''' previous test's data.
    ''' </summary>
    <SetUp> Public Sub StartJob()
        Db.Clear()
        Ui.Start()
        For Each f In {"Modele.xls", "EvvaNia_HitP.xls", "EvvaNia_PoidsAccess.xls"}
            ' Copies the spreadsheets from the test directory to the application's startup folder,
            ' overwriting earlier copies.
            IO.File.Copy(IO.Path.Combine(TestContext.CurrentContext.TestDirectory, f), IO.Path.Combine(Application.StartupPath, f), True)
        Next
    End Sub
    <TearDown> Public Sub NoUnexpectedDialog()
        ' Fails the test when a dialog had no fitting answer or when an answer threw.
        Assert.That(Ui.Unexpected, [Is].Empty, "dialogs left unanswered")
    End Sub
End Class
