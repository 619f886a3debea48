' Shared helpers for the DevExpress editors and grids: they convert operating modes to and from
' display text, read the focused row as a typed item, parse currency input under the application's
' separator, and run a few file-system, popup and null checks. The methods keep no state and do
' not call one another. The two mode converters use the same six string resources in matching
' order.
Imports System.Text.RegularExpressions

Public NotInheritable Class EditorUtilities

    ''' <summary>
    ''' Six modes have their own text, and every other mode, Other included, gets the fallback text.
    ''' </summary>
    Friend Shared Function ModeToText(ByVal mode As AppEnvironment.OperatingMode) As String
        Dim result As String
        Select Case mode
            Case AppEnvironment.OperatingMode.Type1
                result = StringResources.GetString(-393302985)
            Case AppEnvironment.OperatingMode.Type2
                result = StringResources.GetString(-393303002)
            Case AppEnvironment.OperatingMode.Type3
                result = StringResources.GetString(-393303019)
            Case AppEnvironment.OperatingMode.Type4
                result = StringResources.GetString(-393303028)
            Case AppEnvironment.OperatingMode.Type6
                result = StringResources.GetString(-393302030)
            Case AppEnvironment.OperatingMode.Type7
                result = StringResources.GetString(-393302034)
            Case Else
                result = StringResources.GetString(-393302050)
        End Select
        Return result
    End Function

    ''' <summary>
    ''' Mirrors ModeToText: the cases are tried from top to bottom and the first equal string wins,
    ''' while text matching none of the six gives Other.
    ''' </summary>
    Friend Shared Function TextToMode(ByVal text As String) As AppEnvironment.OperatingMode
        Dim result As AppEnvironment.OperatingMode
        Select Case text
            Case StringResources.GetString(-393302985)
                result = AppEnvironment.OperatingMode.Type1
            Case StringResources.GetString(-393303002)
                result = AppEnvironment.OperatingMode.Type2
            Case StringResources.GetString(-393303019)
                result = AppEnvironment.OperatingMode.Type3
            Case StringResources.GetString(-393303028)
                result = AppEnvironment.OperatingMode.Type4
            Case StringResources.GetString(-393302030)
                result = AppEnvironment.OperatingMode.Type6
            Case StringResources.GetString(-393302034)
                result = AppEnvironment.OperatingMode.Type7
            Case Else
                result = AppEnvironment.OperatingMode.Other
        End Select
        Return result
    End Function

    Friend Shared Function AddAmount(ByRef amount As Decimal, ByVal percent As Decimal) As Decimal
        ' Passes both values to MoneyMath and returns its result; amount is not reassigned here
        ' despite ByRef.
        Return MoneyMath.AddPercentRounded(amount, percent)
    End Function

    Friend Shared Function SubtractAmount(ByRef amount As Decimal, ByVal percent As Decimal) As Decimal
        Return MoneyMath.RemovePercentRounded(amount, percent)
    End Function

    Friend Shared Function GetFocusedRow(Of ItemType)(ByRef Grid As DevExpress.XtraGrid.Views.Grid.GridView) As ItemType
        ' CType throws if the row is not an ItemType, and a Nothing row gives Nothing for
        ' reference types.
        GetFocusedRow = CType(Grid.GetRow(Grid.FocusedRowHandle), ItemType)
    End Function

    Friend Shared Function GetFocusedRow(Of ItemType)(ByRef Grid As DevExpress.XtraGrid.Views.BandedGrid.AdvBandedGridView) As ItemType
        GetFocusedRow = CType(Grid.GetRow(Grid.FocusedRowHandle), ItemType)
    End Function

    Friend Shared Function GetFocusedRow(Of ItemType)(ByRef GridLookUp As DevExpress.XtraEditors.GridLookUpEdit) As ItemType
        ' Lookup editors have no focused row handle, so the row is found by using the current
        ' EditValue as the key.
        GetFocusedRow = CType(GridLookUp.Properties.GetRowByKeyValue(GridLookUp.EditValue), ItemType)
    End Function

    Friend Shared Function GetFocusedRow(Of ItemType)(ByRef LookupEdit As DevExpress.XtraEditors.LookUpEdit) As ItemType
        GetFocusedRow = CType(LookupEdit.Properties.GetDataSourceRowByKeyValue(LookupEdit.EditValue), ItemType)
    End Function

    Friend Shared Sub ParseCurrencyEdit(ByVal e As DevExpress.XtraEditors.Controls.ConvertEditValueEventArgs)
        ' An empty or null value returns with Handled left unset, so the editor's own conversion
        ' still applies.
        If e.Value Is Nothing Or e.Value Is DBNull.Value Or String.IsNullOrWhiteSpace(e.Value & String.Empty) Then Return
        Dim tempValue As String = e.Value.ToString
        ' With a comma separator, 1.234,50 keeps the comma, loses the dot and parses as 1234.50.
        If Not tempValue.Contains(AppEnvironment.GetCurrencyDecimalSeparator()) Then

            ' The other mark becomes the separator, so "12.50" is parsed as "12,50" under a comma
            ' separator and "12,50" as "12.50" under a dot.
            If AppEnvironment.GetCurrencyDecimalSeparator() = "," Then
                tempValue = tempValue.Replace(".", AppEnvironment.GetCurrencyDecimalSeparator())
            Else
                tempValue = tempValue.Replace(",", AppEnvironment.GetCurrencyDecimalSeparator())
            End If
        Else
            ' Beside the separator, the other mark only groups thousands and is dropped.
            tempValue = tempValue.Replace(If(AppEnvironment.GetCurrencyDecimalSeparator() = ",", ".", ","), String.Empty)
        End If

        Try
            ' Parsing uses the current culture with the Currency style, which allows a currency
            ' sign, group marks and parentheses.
            e.Value = Decimal.Parse(tempValue, Globalization.NumberStyles.Currency)
        Catch ex As Exception
            ' On failure the error is reported, e.Value keeps the original input and Handled is
            ' still set below.
            Dim errHand As New clsErrorHandler("CurrencyEditValueConverter", ex, "Unable to convert the value: ") With {.Log = "Error while converting the value " & tempValue}
            errHand.handleError(True)
        End Try


        e.Handled = True
    End Sub

    Friend Shared Sub ClearGridFilter(ByRef Grid As DevExpress.XtraGrid.Views.Grid.GridView)
        ' Both the filter criteria and the find-panel text are cleared, so neither of them hides
        ' any row.
        Grid.ActiveFilterCriteria = Nothing
        Grid.FindFilterText = String.Empty
    End Sub

    Friend Shared Function NumericRegex() As Regex

        ' A compiled regex costs extra at construction, and this builds a new instance on every
        ' call.
        Return New Regex(My.Resources.EXCEL_FORMULA_REGEXP, RegexOptions.Compiled)

    End Function

    Friend Shared Sub OpenPath(ByVal folderName As String, ByVal useFileEx As Boolean)
        Try
            If useFileEx Then
                ' True opens folderName itself in Explorer, while False asks Explorer to select
                ' the parent folder of folderName; any launch error is ignored.
                Call Shell("explorer.exe " & folderName, AppWinStyle.NormalFocus)
            Else
                Process.Start("explorer.exe", "/select, " & IO.Path.GetDirectoryName(folderName))
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Controlla la possibilità di scrittura in una directory.
    ''' </summary>
    ''' <param name="dirToTest">Directory su cui testare le proprietà di scrittura</param>
    ''' <returns>True se la dir è scrivibile, False altrimenti</returns>
    Friend Shared Function IsDirectoryWritable(ByVal dirToTest As String) As Boolean
        ' A GUID name keeps the probe file from clashing with files already in the directory.
        Dim tempName As String = Guid.NewGuid.ToString
        Dim fileName As String = System.IO.Path.Combine(dirToTest, tempName)
        Try
            Using sw As New IO.StreamWriter(fileName, False)
                sw.WriteLine("")
                sw.Flush()
                sw.Close()
            End Using
            Try
                My.Computer.FileSystem.DeleteFile(fileName, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
            Catch
                'swallow exception when attempting delete of temp file
            End Try
            ' Returns True once the write has succeeded, even if the delete failed; a missing
            ' directory or denied access falls to the outer Catch and gives False.
            Return True
        Catch
            Return False
        End Try
    End Function

    Friend Shared Function GetApplicationKey() As String
        Return "APPLICATION_KEY_PLACEHOLDER"
    End Function

    Friend Shared Function IsNullOrDbNull(ByVal o As Object) As Boolean
        If o Is Nothing Then
            Return True
        End If
        ' Both Nothing and DBNull.Value give True.
        If IsDBNull(o) Then
            Return True
        End If
        Return False
    End Function

    Friend Shared Sub ResizePopupToEditor(ByVal sender As Object)

        Dim activeEdit As DevExpress.XtraEditors.PopupBaseEdit

        activeEdit = TryCast(sender, DevExpress.XtraEditors.PopupBaseEdit)

        If activeEdit IsNot Nothing Then

            Try
                ' The popup takes the editor's width less 4 pixels and keeps its height, so a
                ' 200-wide editor gets a 196-wide popup; senders of other types are ignored.
                activeEdit.Properties.PopupFormSize = New Size(activeEdit.Width - 4, activeEdit.Properties.PopupFormSize.Height)
            Catch exInner As Exception
                'swallow exception
            End Try
        End If

    End Sub
End Class
