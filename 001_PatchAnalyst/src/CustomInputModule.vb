Imports System.Windows.Forms
Module CustomInputModule

    ''' <summary>
    ''' ListInput displays a modal form which prompts the user to
    ''' select or key in response to a question. The textbox is unbound.
    ''' Answer is the value the user keyed in or selected from the list.
    ''' </summary>
    Function ListInput(Optional ByRef Description As String = "", Optional ByRef List As Object = Nothing, Optional ByRef Title As String = "") As String

        ' Items are read from index 0 to the upper bound, so List is expected to be a zero-based
        ' array.
        Dim i As Short
        With New DropDownInputForm
            For i = 0 To UBound(List)
                .lstDataSet.Items.Add(List(i))
            Next

            .Text = IIf(Title <> "", Title, "")
            .lblDescription.Text = IIf(Description <> "", Description, "")
            .lstDataSet.Text = ""
            .ShowDialog()
            ' The answer is the list's text once the dialog closes: the item chosen or typed, or ""
            ' after Cancel.
            ListInput = .lstDataSet.Text
            .Dispose()
        End With
    End Function


    ''' <summary>
    ''' MultiChoiceListInput displays a modal form which prompts the user to
    ''' select or key in response to a question. The textbox is unbound.
    ''' Answer is a strings() of the values the user selected from the list.
    ''' </summary>
    Function MultiChoiceListInput(Optional ByRef Description As String = "", _
                                  Optional ByRef List As Object = Nothing, _
                                  Optional ByRef Title As String = "", _
                                  Optional ByRef SingleSelect As Boolean = True) As String()

        Dim i As Short
        Dim answers() As String

        ' A new form is created on every call, and the list is filled before the form is shown.
        With New MultiSelectForm

            .lstDataSet.Items.Clear()
            For i = 0 To UBound(List)
                .lstDataSet.Items.Add(List(i))
            Next

            .Text = IIf(Title <> "", Title, "")
            .lblDescription.Text = IIf(Description <> "", Description, "")
            .lstDataSet.Text = ""
            .ShowDialog()

            ' If nothing is selected the function returns Nothing, not an empty array.
            If .lstDataSet.SelectedItems.Count = 0 Then
                .Dispose()
                Exit Function
            Else
                Dim count As Short = 0
                ReDim answers(.lstDataSet.SelectedItems.Count - 1)
                ' Answers come back in list order, not in the order the user clicked them.
                For i = 0 To .lstDataSet.Items.Count - 1
                    If .lstDataSet.GetSelected(i) = True Then
                        answers(count) = .lstDataSet.Items.Item(i)
                        count = count + 1
                    End If
                Next

                MultiChoiceListInput = answers

            End If
            .Dispose()

        End With

    End Function

End Module
