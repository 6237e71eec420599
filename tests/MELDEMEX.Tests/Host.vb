Imports System.Reflection
Imports System.Threading
Imports Xunit

' The tests share the form's settings, files and servers: one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the program as Main does (New FrmScheduler, its Load) on an STA thread, and reaches into it.
''' </summary>
Friend Module Host
    Public Const Flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance

    ''' <summary>Reads a field or property of an object, public or not.</summary>
    Public Function Member(ByVal Obj As Object, ByVal Name As String) As Object
        Return Obj.GetType().InvokeMember(Name, BindingFlags.GetField Or BindingFlags.GetProperty Or Flags, Nothing, Obj, Nothing)
    End Function

    ''' <summary>Calls a method of an object, public or not.</summary>
    Public Function Invoke(ByVal Obj As Object, ByVal Name As String, ByVal ParamArray Args() As Object) As Object
        Return Obj.GetType().InvokeMember(Name, BindingFlags.InvokeMethod Or Flags, Nothing, Obj, Args)
    End Function

    ''' <summary>Presses a button of one of the main window's toolbars, as its click does.</summary>
    Public Sub ClickToolbar(ByVal Frm As Object, ByVal Bar As String, ByVal Button As String)
        Invoke(Frm, Bar & "_ButtonClick", Member(Frm, Bar), New ToolBarButtonClickEventArgs(Member(Frm, Button)))
    End Sub

    ''' <summary>Deletes a site's settings and its line in the root's list.</summary>
    Public Sub RemoveSite(ByVal Name As String)
        DeleteSetting("CFTP", Name)
        SaveSetting("CFTP", "Bookmarks", "Value", If(Replace(GetSetting("CFTP", "Bookmarks", "Value", ""), Name & vbCrLf, ""), "")) ' Replace gives Nothing for an empty list
    End Sub

    ''' <summary>Runs Body on an STA thread, as Main runs the form, and rethrows what it throws.</summary>
    Public Sub RunSta(ByVal Body As System.Action)
        Dim Failure As Exception = Nothing
        Dim T As New Thread(Sub()
                                Try
                                    Body()
                                Catch ex As Exception
                                    Failure = ex
                                End Try
                            End Sub)
        T.SetApartmentState(ApartmentState.STA)
        T.Start()
        Assert.True(T.Join(300000), "form thread hangs")
        If Failure IsNot Nothing Then Throw New Exception("on the form thread", Failure)
    End Sub

    ''' <summary>Starts the main window with a trial licence, runs Body with it, then stops and closes it.</summary>
    Public Sub WithMainWindow(ByVal Body As Action(Of FrmScheduler))
        RunSta(Sub()
                   Dim Frm As New FrmScheduler
                   Try
                       Frm.Show()
                       Application.DoEvents()
                       Body(Frm)
                   Finally
                       Invoke(Frm, "StopSchedule")
                       Frm.Close()
                       File.Delete(Path.Combine(Application.StartupPath, "MELDEMEX.lic"))
                   End Try
               End Sub)
    End Sub

    ''' <summary>Pumps the form's messages until Condition holds; fails after Seconds.</summary>
    Public Sub WaitFor(ByVal Condition As Func(Of Boolean), Optional ByVal Seconds As Integer = 30)
        Dim Until As Date = Now.AddSeconds(Seconds)
        While Not Condition()
            Assert.True(Now < Until, "timed out waiting")
            Application.DoEvents()
            Thread.Sleep(20)
        End While
    End Sub

    ''' <summary>
    ''' When a form of type T (a dialog the program shows modally) opens, runs Act on it once.
    ''' Message boxes are Mono's own forms: name their type "MessageBoxForm" through Of Form and a title.
    ''' </summary>
    Public Sub OnDialog(Of T As Form)(ByVal Act As Action(Of T), Optional ByVal Title As String = Nothing)
        Dim Tick As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler Tick.Tick, Sub()
                                  For Each F As Form In Application.OpenForms
                                      If TypeOf F Is T AndAlso F.Visible AndAlso (Title Is Nothing OrElse F.Text = Title) Then
                                          Tick.Stop()
                                          Act(CType(F, T))
                                          Exit For
                                      End If
                                  Next
                              End Sub
        Tick.Start()
    End Sub

    ''' <summary>Answers the next FrmInput with Text (and its confirm field), then OK.</summary>
    Public Sub OnInput(ByVal Text As String)
        OnDialog(Of FrmInput)(Sub(F)
                                  Member(F, "TxtResult").Text = Text
                                  Member(F, "TxtResult1").Text = Text
                                  Member(F, "BtnOK").PerformClick()
                              End Sub)
    End Sub
End Module
