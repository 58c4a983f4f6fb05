''' <summary>
''' Test helper: runs test code on one UI thread, closes the message boxes that would block (recording
''' their text in Messages) and hands each awaited dialog to the test's action.
''' </summary>
Public Module TestUi

    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly m_queue As New System.Collections.Concurrent.BlockingCollection(Of Action)
    Private ReadOnly m_dialogs As New List(Of KeyValuePair(Of Type, Action(Of Form)))
    Private m_thread As Threading.Thread

    ''' <summary>Runs the body on the UI thread and waits for it; its exception is the test's.</summary>
    Public Sub Run(ByVal body As Action)
        If m_thread Is Nothing Then
            m_thread = New Threading.Thread(Sub()
                                                For Each a As Action In m_queue.GetConsumingEnumerable()
                                                    a()
                                                Next
                                            End Sub)
            m_thread.SetApartmentState(Threading.ApartmentState.STA)
            m_thread.IsBackground = True
            m_thread.Start()
        End If
        Messages.Clear()
        m_dialogs.Clear()
        Dim err As Exception = Nothing
        Dim done As New Threading.ManualResetEventSlim
        m_queue.Add(Sub()
                        Dim tmr As New Timer With {.Interval = 100}
                        AddHandler tmr.Tick, AddressOf Tick
                        tmr.Start()
                        Try
                            body()
                        Catch ex As Exception
                            err = ex
                        Finally
                            tmr.Dispose()
                            For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                f.Dispose()
                            Next
                            done.Set()
                        End Try
                    End Sub)
        If Not done.Wait(TimeSpan.FromMinutes(3)) Then Throw New TimeoutException("UI thread blocked")
        If err IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(err).Throw()
    End Sub

    ''' <summary>The next modal dialog of type T that opens is handed to the action.</summary>
    Public Sub OnDialog(Of T As Form)(ByVal action As Action(Of T))
        m_dialogs.Add(New KeyValuePair(Of Type, Action(Of Form))(GetType(T), Sub(f) action(CType(f, T))))
    End Sub

    Private Sub Tick(sender As Object, e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If Not f.Visible Then Continue For
            If f.GetType.Name = "MessageBoxForm" Then
                Messages.Add(CStr(f.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or
                                                     Reflection.BindingFlags.Instance).GetValue(f)))
                f.Close()
                Exit For
            End If
            Dim idx As Integer = m_dialogs.FindIndex(Function(d) d.Key Is f.GetType)
            If idx >= 0 AndAlso f.Modal Then
                Dim action As Action(Of Form) = m_dialogs(idx).Value
                m_dialogs.RemoveAt(idx)
                f.BeginInvoke(Sub() action(f))
                Exit For
            End If
        Next
    End Sub

End Module
