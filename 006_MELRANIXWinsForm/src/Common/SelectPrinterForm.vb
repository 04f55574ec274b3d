' Lets the user pick one of the installed printers and remembers that choice in the current user's
' registry for the next time the form opens. On load the list is filled from
' PrinterSettings.InstalledPrinters, and then the saved name is preselected if it is still
' installed. Print keeps the first selected item in a field and writes it back to the registry
' before closing, while Cancel clears the field. Callers read the result through
' GetSelectedPrinter after the form closes, and Nothing there means no printer was chosen.
Option Strict On
Imports Infrastructure.Web.UI.ScreenMessage
Imports Microsoft.Win32
Imports System.Drawing.Printing

Namespace Common
Public Class SelectPrinterForm

    ''' <summary>
    ''' Stays Nothing until Print succeeds; Cancel resets it, so closing the form any other way also
    ''' leaves Nothing.
    ''' </summary>
    Dim selectedPrinterName As String = Nothing

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub SelectPrinterForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The list must be filled first because SelectLastPrinter matches the saved name against
        ' the items already in it.
        InitPrinterList()
        SelectLastPrinter()
    End Sub

    Protected Overrides Sub InitLabels()
        Text = m_CommonLabel.GetString("LblPrint")
        GbxSelPrinter.Text = m_CommonLabel.GetString("LblSelPrinters")
        CmdPrint.Text = m_CommonLabel.GetString("LblPrint")
        CmdCancel.Text = m_CommonLabel.GetString("LblCancel")
    End Sub

    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        selectedPrinterName = Nothing
        Me.Close()
    End Sub

    Public Function GetSelectedPrinter() As String
        Return selectedPrinterName
    End Function

    Private Sub CmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint.Click
        ' With nothing selected the form stays open and only shows a prompt, so a closed form
        ' after Print always has a name.
        If LstPrinters.SelectedItems.Count > 0 Then
            selectedPrinterName = LstPrinters.SelectedItems(0).Text
            ' A registry failure inside SaveLastPrinter is caught and shown there, so the form
            ' still closes with the name set.
            SaveLastPrinter(selectedPrinterName)
            Me.Close()
        Else
            Message.MessageHelper.ShowMsg(ScreenMessageType.OnlyOKButton, m_CommonLabel.GetString("LblPlsSelectPrinter"))
        End If
    End Sub

    Private Sub InitPrinterList()
        ' Emptied first so the list never holds duplicates from an earlier fill.
        LstPrinters.Clear()
        For Each printer As String In PrinterSettings.InstalledPrinters
            LstPrinters.Items.Add(printer)
        Next
    End Sub

    Private Sub SelectLastPrinter()
        Try
            Dim lastPrinter As String = Nothing
            ' Each key level may be missing on first use; any missing level leaves lastPrinter as
            ' Nothing and nothing is preselected.
            Using softwareKey As RegistryKey = Registry.CurrentUser.OpenSubKey("SOFTWARE")
                If softwareKey IsNot Nothing Then
                    Using key As RegistryKey = softwareKey.OpenSubKey("Northwind Form")
                        If key IsNot Nothing Then
                            lastPrinter = CStr(key.GetValue("Last Printer Name"))
                        End If
                    End Using
                End If
            End Using

            If lastPrinter IsNot Nothing Then
                ' If the saved printer is no longer installed, no item matches and the list is
                ' left without a selection.
                For available As Integer = 0 To LstPrinters.Items.Count - 1
                    If LstPrinters.Items(available).Text = lastPrinter Then
                        LstPrinters.Items(available).Selected = True
                        LstPrinters.Select()
                    End If
                Next
            End If
        Catch ex As Exception
            ' Errors are shown and logged but not rethrown, so a bad registry read never stops the
            ' form from loading.
            Message.MessageHelper.ShowExceptionWithLog(ex, Me.Name, ex.Message)
        End Try
    End Sub

    Private Sub SaveLastPrinter(ByVal printerName As String)
        Try
            ' CreateSubKey opens the key or creates it, so the first save works even before any
            ' value exists.
            Using softwareKey As RegistryKey = Registry.CurrentUser.CreateSubKey("SOFTWARE")
                If softwareKey IsNot Nothing Then
                    Using key As RegistryKey = softwareKey.CreateSubKey("Northwind Form")
                        If key IsNot Nothing Then
                            key.SetValue("Last Printer Name", printerName)
                        End If
                    End Using
                End If
            End Using
        Catch ex As Exception
            Message.MessageHelper.ShowExceptionWithLog(ex, Me.Name, ex.Message)
        End Try
    End Sub

End Class
End Namespace
