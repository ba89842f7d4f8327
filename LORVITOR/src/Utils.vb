' Helpers for Windows Forms controls and number formatting. Two binders fill a combo box from an
' enumeration or a string array through a new two-column DataTable (Value, Description), with an
' optional leading null row, and then make any SelectedValue binding re-read its value.
' ComboboxAddNull instead merges a null row into the DataTable already behind a combo box.
' PerformValidating runs a control's Validating step on demand, and TextBoxBase uses it for its
' own PerformValidating. FormatText builds the custom number format that TextBoxNumeric applies to
' its text.
Imports System.ComponentModel
Imports System.Reflection

Public Module Utils

    Public Sub ComboboxBindEnumeration(ByVal comboBox As System.Windows.Forms.ComboBox, ByVal sourceEnumType As System.Type, ByVal allowNullValue As Boolean)

        Dim dataTable As System.Data.DataTable = New System.Data.DataTable()
        ' Value is typed as the enumeration's underlying type, so SelectedValue returns, for
        ' instance, an Integer rather than the enum member.
        Dim valueDataColumn As System.Data.DataColumn = New System.Data.DataColumn("Value", System.Enum.GetUnderlyingType(sourceEnumType))
        Dim textDataColumn As System.Data.DataColumn = New System.Data.DataColumn("Description", GetType(String))
        dataTable.Columns.Add(valueDataColumn)
        dataTable.Columns.Add(textDataColumn)
        ' The table becomes the data source while still empty, and rows added below still appear
        ' through its change notifications.
        comboBox.DataSource = dataTable
        comboBox.ValueMember = valueDataColumn.ColumnName
        comboBox.DisplayMember = textDataColumn.ColumnName
        Dim values As System.Array = System.Enum.GetValues(sourceEnumType)
        If (allowNullValue) Then
            ' The optional null row is added first, so it heads the list with blank text and a
            ' DBNull value.
            dataTable.Rows.Add(New Object() {System.Convert.DBNull, System.Convert.DBNull})
        End If
        Dim i As Integer
        For i = 0 To values.Length - 1
            ' The display text for each member comes from Enums.EnumUtils.GetDescription.
            dataTable.Rows.Add(New Object() {values.GetValue(i), Enums.EnumUtils.GetDescription(sourceEnumType, values.GetValue(i))})
        Next i
        ' AcceptChanges leaves the rows in the Unchanged state rather than Added.
        dataTable.AcceptChanges()
        ' After the list is replaced, the SelectedValue binding re-reads its source so that the
        ' item matching the bound value is selected again.
        If comboBox.DataBindings("SelectedValue") IsNot Nothing Then
            comboBox.DataBindings("SelectedValue").ReadValue()
        End If

    End Sub

    Sub ComboboxBindStrings(ByVal comboBox As System.Windows.Forms.ComboBox, ByVal strings() As String, ByVal allowNullValue As Boolean)

        Dim dataTable As System.Data.DataTable = New System.Data.DataTable()
        Dim valueDataColumn As System.Data.DataColumn = New System.Data.DataColumn("Value", GetType(String))
        Dim textDataColumn As System.Data.DataColumn = New System.Data.DataColumn("Description", GetType(String))
        dataTable.Columns.Add(valueDataColumn)
        dataTable.Columns.Add(textDataColumn)
        comboBox.DataSource = dataTable
        comboBox.ValueMember = valueDataColumn.ColumnName
        comboBox.DisplayMember = textDataColumn.ColumnName
        If (allowNullValue) Then
            dataTable.Rows.Add(New Object() {System.Convert.DBNull, System.Convert.DBNull})
        End If
        If (Not (strings Is Nothing)) Then
            Dim i As Integer
            For i = 0 To strings.Length - 1
                ' Each string serves as both value and text. A Nothing array leaves only the
                ' optional null row.
                dataTable.Rows.Add(New Object() {strings(i), strings(i)})
            Next i
        End If
        dataTable.AcceptChanges()
        If comboBox.DataBindings("SelectedValue") IsNot Nothing Then
            comboBox.DataBindings("SelectedValue").ReadValue()
        End If
    End Sub

    Sub ComboboxAddNull(ByVal comboBox As System.Windows.Forms.ComboBox, ByVal valueMemberNullValue As Object, ByVal displayMemberNullValue As Object)

        ' Only a DataTable, or a BindingSource over a DataSet whose DataMember names a table, is
        ' handled. Any other source leaves the combo box unchanged.
        If comboBox.DataSource Is Nothing Then Exit Sub

        Dim dataTable As System.Data.DataTable = Nothing
        Dim bindingSource As System.Windows.Forms.BindingSource = TryCast(comboBox.DataSource, System.Windows.Forms.BindingSource)
        If bindingSource IsNot Nothing Then
            Dim dataSet As System.Data.DataSet = TryCast(bindingSource.DataSource, System.Data.DataSet)
            If dataSet IsNot Nothing Then
                dataTable = dataSet.Tables(bindingSource.DataMember)
            End If
        Else
            dataTable = TryCast(comboBox.DataSource, System.Data.DataTable)
        End If

        If dataTable IsNot Nothing Then
            ' Clone copies the schema without rows, so the null row is built against the same
            ' columns.
            Dim dt As System.Data.DataTable = dataTable.Clone()
            Dim displayMember As String = comboBox.DisplayMember
            Dim valueMember As String = comboBox.ValueMember
            For Each column As System.Data.DataColumn In dt.Columns
                ' Non-nullable columns get a default suited to their type so the new row satisfies
                ' them. For example, an Integer column receives 0 and a String column receives an
                ' empty string.
                If (Not (column.AllowDBNull)) Then
                    If (column.DataType Is GetType(String)) Then
                        column.DefaultValue = String.Empty
                    ElseIf (column.DataType Is GetType(Byte())) Then
                        column.DefaultValue = New Byte() {}
                    ElseIf (column.DataType Is GetType(Boolean)) Then
                        column.DefaultValue = False
                    ElseIf (column.DataType Is GetType(DateTime)) Then
                        column.DefaultValue = DateTime.MinValue
                    ElseIf (column.DataType Is GetType(Char)) Then
                        column.DefaultValue = "0"c
                    ElseIf (column.DataType Is GetType(TimeSpan)) Then
                        column.DefaultValue = TimeSpan.Zero
                    Else
                        column.DefaultValue = 0
                    End If
                End If
            Next column

            Dim dataRow As System.Data.DataRow = dt.NewRow()
            dataRow(valueMember) = valueMemberNullValue
            dataRow(displayMember) = displayMemberNullValue

            dt.Rows.Add(dataRow)
            dt.AcceptChanges()
            ' Merge adds the row to the bound table. If the table has a primary key, a row with
            ' the same key is updated instead.
            dataTable.Merge(dt)
            ' Applies only when the combo box has a SelectedValue binding.
            If comboBox.DataBindings("SelectedValue") IsNot Nothing Then
                ' With this set, the binding selects the null row's value whenever the source
                ' field is DBNull.
                comboBox.DataBindings("SelectedValue").NullValue = valueMemberNullValue
            End If
        End If
    End Sub


    ''' <summary>Indica se viene superata la validazione dato un controllo.</summary>
    Public Function PerformValidating(ByVal control As Control) As Boolean
        Dim e As CancelEventArgs
        ' The lookup on the runtime type finds the most derived OnValidating, such as
        ' TextBoxNumeric's override, and invokes it with a fresh CancelEventArgs.
        Dim met As MethodInfo = control.GetType().GetMethod("OnValidating", BindingFlags.NonPublic Or BindingFlags.Instance)
        e = New CancelEventArgs()
        met.Invoke(control, New Object() {e})
        ' The result is true unless an override or a Validating handler set Cancel. OnValidated
        ' isn't invoked, so no post-validation formatting happens.
        PerformValidating = Not e.Cancel
    End Function


    Public Function FormatText(ByVal value As String, ByVal decimalPlaces As Integer, ByVal thousandsSeparator As Boolean, ByVal includeDecimalZero As Boolean) As String
        Dim number As Decimal
        Dim formatString As String = String.Empty
        ' For example, thousands on, 2 places and zeros off builds "#,##0.##", which turns
        ' "1234.5" into "1,234.5"; with zeros on, "#,##0.00" gives "1,234.50".
        If thousandsSeparator Then
            formatString = "#,##0"
        Else
            formatString = "0"
        End If

        If decimalPlaces > 0 Then
            formatString += "."
            If includeDecimalZero Then
                formatString += New [String]("0"c, decimalPlaces)
            Else
                formatString += New [String]("#"c, decimalPlaces)
            End If
        End If
        ' Convert.ToDecimal uses the current culture and throws on non-numeric text, which is why
        ' the Text setter checks IsNumeric first. Digits beyond the places are rounded: for
        ' example, "1.236" with 2 places gives "1.24".
        number = System.Convert.ToDecimal(value)
        ' In the format string, "," and "." are placeholders that ToString replaces with the
        ' current culture's separators.
        FormatText = number.ToString(formatString)
    End Function

End Module
