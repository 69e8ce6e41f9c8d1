Imports System.Windows.Forms

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Helpers for tests that reach a modal dialog: a WinForms timer keeps ticking while the dialog
''' pumps messages, finds the open form that matches and acts on it.
''' </summary>
Module TestSupport
    Public Function WhenOpen(ByVal match As Func(Of Form, Boolean), ByVal act As Action(Of Form)) As Timer
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms
                                   If f.Visible AndAlso match(f) Then
                                       t.Stop()
                                       act(f)
                                       Exit For
                                   End If
                               Next
                           End Sub
        t.Start()
        Return t
    End Function

    ''' <summary>
    ''' Clicks the named button of the form.
    ''' </summary>
    Public Sub Click(ByVal f As Form, ByVal name As String)
        CType(f.Controls.Find(name, True)(0), Button).PerformClick()
    End Sub
End Module
