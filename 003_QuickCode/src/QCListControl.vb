' A list box bound to a QuickCode list, showing each entry's ListCaption and using its Key as the
' item value, and mapping the selected Key back to the QuickCode object held in that list.
Imports System.Runtime.InteropServices
Imports QuickCodeLib

Friend Class QCListControl
    Inherits ListBox

    Private Const LB_SETTABSTOPS As Integer = 402

    <DllImport("User32.dll", EntryPoint:="SendMessageA", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Private Shared Sub SendMessage(ByVal hWnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByRef lParam As Integer)
    End Sub

    Public Sub New()
        MyBase.New()
    End Sub

    Private m_list As QuickCodeList

    <System.ComponentModel.Browsable(False)> _
    Public Property QuickCodeList() As QuickCodeList
        Get
            Return m_list
        End Get
        Set(ByVal Value As QuickCodeList)
            m_list = Value
            ' The binding is cleared before the members change and DataSource is set last, so the
            ' box rebinds against the new list; a Nothing list leaves the box empty and unbound.
            Me.DataSource = Nothing
            Me.DisplayMember = ""
            Me.ValueMember = ""


            If Not IsNothing(Value) Then
                Me.DisplayMember = "ListCaption"
                Me.ValueMember = "Key"
                Me.DataSource = Value.QuickCodes
            End If
        End Set
    End Property

    Public Function SelectedQuickCode() As QuickCodeLib.QuickCode
        If Me.SelectedValue Is Nothing Then
            SelectedQuickCode = Nothing
        Else
            ' Indexes the held list with the selected Key; when nothing is selected the result is
            ' Nothing.
            SelectedQuickCode = m_list(Me.SelectedValue)
        End If
    End Function

    Public Function SelectedCount() As Integer
        Return Me.SelectedIndices.Count()
    End Function

End Class
