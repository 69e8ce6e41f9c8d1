' Switches the calling thread's UI and formatting cultures and then reapplies a form's localized
' resources to the form and everything inside it. SetLanguage applies the "$this" entry to the
' form. The first ApplyResouce overload walks child controls recursively by name. ToolStrip items
' and their drop-down items are reached through the other two overloads. Any failure makes
' SetLanguage return False.
Imports System.Threading
Imports System.ComponentModel
Imports System.Globalization
Imports System.Windows.Forms
Imports System.Resources

Public Class LanguageHelper
    Public Shared Function SetLanguage(ByVal languageName As String, ByVal frm As Form) As Boolean
        Try
            Thread.CurrentThread.CurrentUICulture = CultureInfo.GetCultureInfo(languageName)
            Thread.CurrentThread.CurrentCulture = CultureInfo.GetCultureInfo(languageName)
            ' Resources are looked up by the form's type, and each control's entry is keyed by its
            ' Name.
            Dim res As ComponentResourceManager = New ComponentResourceManager(frm.GetType())
            res.ApplyResources(frm, "$this")
            ApplyResouce(frm, res)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Shared Sub ApplyResouce(ByVal control As Control, ByVal res As ComponentResourceManager)
        For Each ctl As Control In control.Controls
            '对所有的控件从资源清单中应用资源
            res.ApplyResources(ctl, ctl.Name)
            ApplyResouce(ctl, res)
            '如果有ToolStrip，它是作为control的Control属性出现，而不在control中。
            If ctl.GetType() = GetType(ToolStrip) Or ctl.GetType().IsSubclassOf(GetType(ToolStrip)) Then
                ApplyResouce(CType(ctl, ToolStrip), res)
            End If
        Next
    End Sub

    Private Shared Sub ApplyResouce(ByVal toolstrip As ToolStrip, ByVal resources As ComponentResourceManager)

        If toolstrip.Items.Count > 0 Then
            For Each item As ToolStripItem In toolstrip.Items
                ApplyResouce(item, resources)
            Next
        End If
    End Sub

    Private Shared Sub ApplyResouce(ByVal item As ToolStripItem, ByVal resources As ComponentResourceManager)
        resources.ApplyResources(item, item.Name)
        ' This covers menu and drop-down button items, whose sub-items are localized recursively
        ' by name.
        If item.GetType().IsSubclassOf(GetType(ToolStripDropDownItem)) Then
            Dim tool As ToolStripDropDownItem = CType(item, ToolStripDropDownItem)
            If tool.DropDownItems.Count > 0 Then
                For Each dropItem As ToolStripItem In tool.DropDownItems
                    ApplyResouce(dropItem, resources)
                Next
            End If

        End If
    End Sub

End Class
