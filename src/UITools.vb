' Lets a combo box hold an integer beside each shown entry by filling it with ListBoxItem objects,
' whose ItemString is displayed and whose ItemData is kept alongside. The shared helpers read or
' write an entry by index on any ComboBox passed in; only GetItemString also handles plain string
' entries.
Option Strict On
Option Explicit On

Public Class UITools
    Inherits System.Windows.Forms.ComboBox

    Public Class ListBoxItem
        Private mstrItemString As String
        Private mintItemData As Int32

        Public Sub New(strItemString As String, strItemData As Int32)
            mstrItemString = strItemString
            mintItemData = strItemData
        End Sub

        Public Property ItemString As String
            Get
                Return mstrItemString
            End Get
            Set(value As String)
                mstrItemString = value
            End Set
        End Property

        Public Property ItemData As Int32
            Get
                Return mintItemData
            End Get
            Set(value As Int32)
                mintItemData = value
            End Set
        End Property

        ''' <summary>
        ''' Returning the item string lets the entry show its text even where DisplayMember is not
        ''' set.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return mstrItemString
        End Function
    End Class

    Public Shared Sub InitComboBox(objComboBox As System.Windows.Forms.ComboBox)
        ' Makes the combo box display the ItemString property of each ListBoxItem entry.
        objComboBox.DisplayMember = "ItemString"
    End Sub

    Public Shared Function GetItemString(objComboBox As System.Windows.Forms.ComboBox,
                                        lngIndex As Integer) As String
        Dim objItem As Object
        Dim strReturn As String
        strReturn = Nothing

        ' A Nothing combo box returns Nothing; an index outside the Items list throws from Items.
        If Not IsNothing(objComboBox) Then
            objItem = objComboBox.Items(lngIndex)
            If TypeOf objItem Is ListBoxItem Then
                strReturn = CType(objItem, ListBoxItem).ItemString
            Else
                strReturn = CType(objItem, String)
            End If
        End If
        Return strReturn
    End Function

    Public Shared Function GetItemData(objComboBox As System.Windows.Forms.ComboBox,
                                        lngIndex As Integer) As Integer
        Dim objItem As Object
        Dim lngReturn As Integer

        ' For a Nothing combo box or an entry that is not a ListBoxItem, the result stays 0, the
        ' Integer default.
        If Not IsNothing(objComboBox) Then
            objItem = objComboBox.Items(lngIndex)
            If TypeOf objItem Is ListBoxItem Then
                lngReturn = CType(objItem, ListBoxItem).ItemData
            End If
        End If
        Return lngReturn
    End Function

    Public Shared Sub SetItemData(objComboBox As System.Windows.Forms.ComboBox,
                                    lngIndex As Integer, strData As String)
        Dim objItem As Object

        If Not IsNothing(objComboBox) Then
            objItem = objComboBox.Items(lngIndex)
            If TypeOf objItem Is ListBoxItem Then
                ' CInt converts the text, so "12" stores 12; text that is not a number throws.
                CType(objItem, ListBoxItem).ItemData = CInt(strData)
            End If
        End If
    End Sub

End Class
