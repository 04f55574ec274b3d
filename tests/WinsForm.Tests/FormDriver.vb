Imports System.IO
Imports System.Reflection
Imports Xunit

''' <summary>
''' Drives the program's forms the way a user does: finds their controls by name, clicks them, and
''' answers the message boxes they open.
''' </summary>
Public Module FormDriver
    ''' <summary>The form's control or menu item held in the field of that name.</summary>
    Public Function Part(Of T)(ByVal form As Form, ByVal name As String) As T
        Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic
        Dim prop As PropertyInfo = form.GetType().GetProperty(name, flags)
        If prop IsNot Nothing Then Return CType(prop.GetValue(form, Nothing), T)
        Return CType(form.GetType().GetField(name, flags).GetValue(form), T)
    End Function

    ''' <summary>The open form of that type name, or Nothing.</summary>
    Public Function OpenForm(ByVal typeName As String) As Form
        For Each f As Form In Application.OpenForms
            If f.GetType().Name = typeName AndAlso Not f.IsDisposed Then Return f
        Next
        Return Nothing
    End Function

    ''' <summary>Lets the message loop run until the condition holds (or 10 s pass).</summary>
    Public Sub WaitFor(ByVal condition As Func(Of Boolean))
        Dim till As Date = Date.Now.AddSeconds(10)
        While Not condition() AndAlso Date.Now < till
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub

    ''' <summary>
    ''' Runs the action; every message box it opens is answered with the given button. Returns the
    ''' texts of those boxes, one a line (another dialog gives its type name in brackets). A dialog
    ''' of the type keepOpen is the one under test: it is left to the test.
    ''' </summary>
    Public Function Answering(ByVal answer As DialogResult, ByVal action As Action, Optional ByVal keepOpen As Type = Nothing) As String
        Dim texts As New Text.StringBuilder
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                       If f.GetType().Name = "MessageBoxForm" AndAlso f.Visible Then
                                           Dim text As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
                                           texts.AppendLine(CStr(text.GetValue(f)))
                                           f.DialogResult = answer
                                       ElseIf f.Modal AndAlso f.Visible AndAlso f.GetType() IsNot keepOpen Then
                                           ' Any other dialog is unexpected: it is named and closed
                                           ' rather than left to block the test.
                                           texts.AppendLine("[" & f.GetType().Name & "]")
                                           f.Close()
                                       End If
                                   Next
                               End Sub
        timer.Start()
        Try
            action()
        Finally
            timer.Stop()
            timer.Dispose()
        End Try
        Return texts.ToString()
    End Function

    ''' <summary>
    ''' Runs the action (which opens dialogs) while a timer takes the steps in turn: each step is tried
    ''' on every tick until it reports that it has done its part (answered a dialog, pressed a button).
    ''' A step's failure is thrown here. After 20 s every dialog still open is closed, so that the
    ''' test fails instead of hanging.
    ''' </summary>
    Public Sub Driving(ByVal action As Action, ByVal ParamArray steps() As Func(Of Boolean))
        Dim done As Integer = 0
        Dim failure As Exception = Nothing
        Dim till As Date = Date.Now.AddSeconds(20)
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   If Date.Now > till Then
                                       For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                           If f.Modal AndAlso f.Visible Then f.Close()
                                       Next
                                   ElseIf done < steps.Length AndAlso failure Is Nothing Then
                                       ' No tick while the step works (it may open a message box).
                                       timer.Stop()
                                       Try
                                           If steps(done)() Then done += 1
                                       Catch ex As Exception
                                           failure = ex
                                       End Try
                                       timer.Start()
                                   End If
                               End Sub
        timer.Start()
        Try
            action()
        Finally
            timer.Stop()
            timer.Dispose()
        End Try
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
        Assert.Equal(steps.Length, done)
    End Sub

    ''' <summary>
    ''' Runs the action with a desktop opener (xdg-open) on the PATH that writes down what it is
    ''' given; returns that (Nothing when nothing was opened within 10 s).
    ''' </summary>
    Public Function Opened(ByVal action As Action) As String
        Dim opener As String = IO.Path.Combine(TestHost.Root, "opener")
        Dim mark As String = IO.Path.Combine(opener, "opened")
        Dim script As String = IO.Path.Combine(opener, "xdg-open")
        Directory.CreateDirectory(opener)
        File.Delete(mark)
        File.WriteAllText(script, "#!/bin/sh" & vbLf & "echo ""$1"" > '" & mark & "'" & vbLf)
        Process.Start("chmod", "+x " & script).WaitForExit()
        Dim searchPath As String = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", opener & ":" & searchPath)
        Try
            action()
            WaitFor(Function() File.Exists(mark) AndAlso File.ReadAllText(mark) <> "")
            Return If(File.Exists(mark), File.ReadAllText(mark).Trim(), Nothing)
        Finally
            Environment.SetEnvironmentVariable("PATH", searchPath)
        End Try
    End Function

    ''' <summary>A step: once a dialog of that type name shows, onDialog works in it.</summary>
    Public Function Dialog(ByVal typeName As String, ByVal onDialog As Action(Of Form)) As Func(Of Boolean)
        Return Function()
                   ' A dialog closed earlier stays among the open forms, hidden.
                   Dim shown As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.GetType().Name = typeName AndAlso f.Visible)
                   If shown Is Nothing Then Return False
                   onDialog(shown)
                   Return True
               End Function
    End Function

    ''' <summary>A step: types the path into the open file dialog and presses its Open (or Save) button.</summary>
    Public Function ChooseFile(ByVal path As String) As Func(Of Boolean)
        Return Dialog("DialogForm", Sub(f)
                                        Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic
                                        Dim fileDialog As Object = f.GetType().GetField("owner", flags).GetValue(f)
                                        CType(GetType(FileDialog).GetField("fileNameComboBox", flags).GetValue(fileDialog), ComboBox).Text = path
                                        CType(GetType(FileDialog).GetField("openSaveButton", flags).GetValue(fileDialog), Button).PerformClick()
                                    End Sub)
    End Function
End Module
