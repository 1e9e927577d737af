''' <summary>
''' A ListBox of MissingAC items whose Sort override reorders them in place with a bubble sort,
''' keyed on RefNo or on Title depending on which option is checked on Main_Panel.
''' </summary>
Class listboxMissingACs

    Inherits ListBox
    Sub New()

    End Sub

    Protected Overrides Sub Sort()
        ' MissingACs need to be sorted by either the refno or the aircraft Short Title

        If Me.Items.Count > 1 Then

            Dim bfSwap As Boolean
            Dim bSwap As Boolean


            ' Passes repeat until one makes no swap. Only strictly smaller items move, so equal
            ' keys keep their order. For example, RefNos 3,1,2 become 1,3,2, then 1,2,3, and a
            ' third pass confirms the order.
            Do
                bSwap = False

                For i = Me.Items.Count - 1 To 1 Step -1


                    If Main_Panel.rbRefNo.Checked Then
                        bfSwap = (CType(Me.Items(i), MissingAC).RefNo < CType(Me.Items(i - 1), MissingAC).RefNo)
                    Else
                        bfSwap = (CType(Me.Items(i), MissingAC).Title < CType(Me.Items(i - 1), MissingAC).Title)
                    End If

                    If bfSwap Then
                        Dim t As Object = Me.Items(i)
                        Me.Items(i) = Me.Items(i - 1)
                        Me.Items(i - 1) = t
                        bSwap = True
                    End If

                Next

            Loop Until Not bSwap
        End If
    End Sub
End Class
