Imports System.Reflection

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
End Module
