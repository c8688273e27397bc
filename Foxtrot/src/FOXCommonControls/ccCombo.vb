Option Explicit On

Namespace Global.FOXCommonControls

    ''' <summary>A drop-down list whose entries carry a tag (e.g. the search scope of the search bar).</summary>
    Public Class ccCombo
        Inherits ComboBox

        ''' <summary>One entry: its text and tag.</summary>
        Public Class CComboItem
            Public Property Text As String
            Public Property Tag As Object
            Public Property IconKey As String

            Public Overrides Function ToString() As String
                Return Text
            End Function
        End Class

        Public Sub New()
            Me.DropDownStyle = ComboBoxStyle.DropDownList
        End Sub

        ''' <summary>Adds an entry; blnSelect makes it the selected one.</summary>
        Public Function AddItem(ByVal strText As String, ByVal objTag As Object, Optional ByVal strIconKey As String = "", Optional ByVal blnSelect As Boolean = False) As CComboItem
            Dim objItem As New CComboItem With {.Text = strText, .Tag = objTag, .IconKey = strIconKey}
            Me.Items.Add(objItem)
            If blnSelect Then Me.SelectedItem = objItem
            Return objItem
        End Function

        Public Sub Clear()
            Me.Items.Clear()
        End Sub

        ''' <summary>Entries shown without scrolling (1 to 100).</summary>
        Public Shadows Property MaxDropdownItems As Integer
            Get
                Return MyBase.MaxDropDownItems
            End Get
            Set(value As Integer)
                MyBase.MaxDropDownItems = Math.Max(1, Math.Min(100, value))
            End Set
        End Property

        ''' <summary>The tag of the selected entry (Nothing when none is selected).</summary>
        Public ReadOnly Property SelectedItemTag As Object
            Get
                Dim objItem As CComboItem = TryCast(Me.SelectedItem, CComboItem)
                Return If(objItem Is Nothing, Nothing, objItem.Tag)
            End Get
        End Property

        ''' <summary>Selects the entry whose tag equals objTag. False when there is none.</summary>
        Public Function SelectItemByTag(ByVal objTag As Object) As Boolean
            For Each objItem As CComboItem In Me.Items
                If Object.Equals(objItem.Tag, objTag) OrElse (objItem.Tag IsNot Nothing AndAlso objTag IsNot Nothing AndAlso CStr(objItem.Tag) = CStr(objTag)) Then
                    Me.SelectedItem = objItem
                    Return True
                End If
            Next
            Return False
        End Function

    End Class

End Namespace
