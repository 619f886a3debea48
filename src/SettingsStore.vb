Imports DevExpress.Xpo

''' <summary>
''' Named values kept as rows of the agent's database.
''' </summary>
Friend NotInheritable Class SettingsStore

    ''' <summary>
    ''' Every read and write goes through this one session, and new rows are created in it and saved
    ''' by it.
    ''' </summary>
    Private ReadOnly _session As Session

    Friend Sub New(ByVal session As Session)
        _session = session
    End Sub

    Friend Sub New(ByVal dataLayer As IDataLayer)
        _session = New Session(dataLayer)
    End Sub

    Friend Function getValueSetting(ByVal key As String, ByVal defaultValue As String) As String
        ' The row is looked up by its name, the key of nfbka_db.settings. A name never saved gives
        ' the default, while a saved row gives its stored text as it is.
        Dim row As nfbka_db.settings = _session.GetObjectByKey(Of nfbka_db.settings)(key)
        If row Is Nothing Then Return defaultValue
        Return row.valore
    End Function

    Friend Sub updateValueSettingGen(ByVal key As String, ByVal value As String)
        Dim row As nfbka_db.settings = _session.GetObjectByKey(Of nfbka_db.settings)(key)
        ' When there is no row yet, one is made with this name, so the same call both inserts and
        ' updates.
        If row Is Nothing Then row = New nfbka_db.settings(_session) With {.nome = key}
        row.valore = value
        row.Save()
    End Sub

    ''' <summary>
    ''' A time of day, stored as text; a missing or unreadable one gives the default.
    ''' </summary>
    Friend Function getValueSettingTime(ByVal key As String, ByVal defaultValue As TimeSpan) As TimeSpan
        Dim value As TimeSpan
        ' A missing key reads as empty text, which fails TryParse and so falls to the default.
        If TimeSpan.TryParse(getValueSetting(key, String.Empty), Globalization.CultureInfo.InvariantCulture, value) Then Return value
        Return defaultValue
    End Function

    Friend Sub updateValueSettingTime(ByVal key As String, ByVal value As TimeSpan)
        ' The invariant "c" form, for example 7h30m as "07:30:00", is the one getValueSettingTime
        ' parses back.
        updateValueSettingGen(key, value.ToString("c"))
    End Sub

End Class
