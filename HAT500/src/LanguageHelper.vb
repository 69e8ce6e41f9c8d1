' Switches the current thread to a named culture, then re-applies a form's localized resources to
' the form, its nested controls and its tool strip items. SetLanguage starts the walk with the
' form itself under the "$this" key. The Control overload recurses through Controls and hands each
' tool strip to the ToolStrip overload. That overload passes each item to the item overload, which
' recurses through drop-down items. Every lookup uses the component's Name as its resource key.
Imports System.Globalization
Imports System.Threading
Imports System.ComponentModel

Public Class LanguageHelper
    ''' <summary>
    ''' Any exception is caught and turned into a False result, for example an unknown culture name
    ''' from GetCultureInfo. Both cultures are set before any resources are applied, so a failure
    ''' partway through can leave the culture changed while the controls are only partly
    ''' relocalized.
    ''' </summary>
    Public Shared Function SetLanguage(ByVal languageName As String, ByVal frm As Form) As Boolean
        Dim ret As Boolean
        Try
            System.Threading.Thread.CurrentThread.CurrentUICulture = CultureInfo.GetCultureInfo(languageName)
            System.Threading.Thread.CurrentThread.CurrentCulture = CultureInfo.GetCultureInfo(languageName)
            Dim res As New ComponentResourceManager(frm.[GetType]())
            res.ApplyResources(frm, "$this")
            ApplyResouce(frm, res)
            ret = True
        Catch ex As Exception
            ret = False
        End Try
        Return ret
    End Function

    Private Shared Sub ApplyResouce(ByVal control As Control, ByVal res As System.ComponentModel.ComponentResourceManager)
        For Each ctrl As Control In control.Controls
            res.ApplyResources(ctrl, ctrl.Name)
            ApplyResouce(ctrl, res)
            ' Tool strip items are not in the Controls collection, so this separate call is what
            ' relocalizes them. The subclass check lets derived strips such as menu and status
            ' strips through, and DirectCast picks the ToolStrip overload.
            If (ctrl.[GetType]() Is GetType(ToolStrip)) Or (ctrl.GetType().IsSubclassOf(GetType(ToolStrip))) Then ApplyResouce(DirectCast(ctrl, ToolStrip), res)
        Next
    End Sub


    Private Shared Sub ApplyResouce(ByVal toolstrip As ToolStrip, ByVal resources As System.ComponentModel.ComponentResourceManager)
        If toolstrip.Items.Count > 0 Then
            For Each item As System.Windows.Forms.ToolStripItem In toolstrip.Items
                ApplyResouce(item, resources)
            Next
        End If
    End Sub

    Private Shared Sub ApplyResouce(ByVal item As ToolStripItem, ByVal resources As System.ComponentModel.ComponentResourceManager)
        resources.ApplyResources(item, item.Name)
        If (item.GetType().IsSubclassOf(GetType(ToolStripDropDownItem))) Then
            Dim dropDwonItem As ToolStripDropDownItem = CType(item, ToolStripDropDownItem)
            If (dropDwonItem.DropDownItems.Count > 0) Then
                For Each dropDown As ToolStripItem In dropDwonItem.DropDownItems
                    ApplyResouce(dropDown, resources)
                Next
            End If
        End If
    End Sub
End Class
