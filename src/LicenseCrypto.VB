Imports Caltevex.com.Sicurezza

Public NotInheritable Class LicenseCrypto

    Friend Shared Function EncryptText(ByVal MyString As String) As String
        Dim dnc As New dnCrypt(eALGORITMO.AES_256)
        Dim iv() As Byte
        iv = dnc.generateIV()
        Dim randomNumber As Random = New Random()
        Randomize()
        Dim chiave As Integer
        chiave = randomNumber.Next(1, 10)
        dnc.key = Convert.FromBase64String(GetKeyByIndex(chiave))
        dnc.iv = iv

        Dim cryptText As String
        cryptText = dnc.Codifica(MyString)

        Return String.Format("{0} | {1} | {2}", chiave, Convert.ToBase64String(iv), cryptText)
    End Function

    Friend Shared Function DecryptText(ByVal MyString As String) As String
        Dim datiSuddivisi() As String

        If MyString = String.Empty Then Return String.Empty

        datiSuddivisi = MyString.Split("|"c)

        If datiSuddivisi.Count <> 2 Then
            MessageBox.Show("Errore di decodifica! Non sono disponibili dati necessari a poter proseguire. Aggiornare il software all'ultima versione.", "ERRORE_DECODIFICA", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return String.Empty
        End If

        Try
            Dim chiave As Integer
            chiave = Integer.Parse(Mid(datiSuddivisi(0), 1, 2))

            Return New dnCrypt(Convert.FromBase64String(Mid(datiSuddivisi(0), 3)), Convert.FromBase64String(GetKeyByIndex(chiave)), eALGORITMO.AES_256).decodifica(datiSuddivisi(1))
        Catch

            MessageBox.Show("Errore di decodifica! Verificare di possedere il codice di abilitazione Ã¯Â¿Â½prodottoÃ¯Â¿Â½. Se lo possiedi, aggiorna il software all'ultima versione.", "ERRORE_DECODIFICA", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return String.Empty
        End Try
    End Function

    Friend Shared Function GetKeyByIndex(ByVal index As Integer) As String
        If index < 1 OrElse index > 10 Then
            MessageBox.Show("Errore di decodifica! Verificare di possedere il codice di abilitazione Ã¯Â¿Â½prodottoÃ¯Â¿Â½. Se lo possiedi, aggiorna il software all'ultima versione.", "ERRORE_DECODIFICA", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return String.Empty
        End If

        Dim keys() As String = {"KEY_00_PLACEHOLDER", "KEY_01_PLACEHOLDER", "KEY_02_PLACEHOLDER", "KEY_03_PLACEHOLDER", "KEY_04_PLACEHOLDER",
                                "KEY_05_PLACEHOLDER", "KEY_06_PLACEHOLDER", "KEY_07_PLACEHOLDER", "KEY_08_PLACEHOLDER", "KEY_09_PLACEHOLDER"}
        Return keys(index)
    End Function

    Friend Shared Function LoadPublicKey() As Chilkat.Rsa
        Dim rsa As New Chilkat.Rsa()
        If Not rsa.UnlockComponent("CHILKAT_UNLOCK_CODE_PLACEHOLDER") Then
            MessageBox.Show(StringResources.GetString(-393306436), StringResources.GetString(-393306549), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing
        End If

        Using pubKey As New Chilkat.PublicKey()
            If Not pubKey.LoadOpenSslPem(System.Text.Encoding.UTF8.GetString(ImageResources.PublicKeyPem())) Then
                MessageBox.Show(StringResources.GetString(-393306588), StringResources.GetString(-393309698), MessageBoxButtons.OK, MessageBoxIcon.Error)
                If AppEnvironment.NeverEnabled() Then
                    MessageBox.Show(pubKey.LastErrorText)
                End If
                Return Nothing
            End If
            rsa.ImportPublicKey(pubKey.GetXml())
        End Using
        Return rsa
    End Function

    Friend Shared Function ComputeFileHash(ByVal filePath As String) As String
        Dim i As Integer
        Dim sb As New System.Text.StringBuilder()
        Using sha As System.Security.Cryptography.SHA256 = System.Security.Cryptography.SHA256.Create()
            Using fs As New System.IO.FileStream(filePath, System.IO.FileMode.Open)
                fs.Position = 0
                Dim hash() As Byte = sha.ComputeHash(fs)
                For i = 0 To hash.Length - 1
                    sb.Append(hash(i).ToString(StringResources.GetString(-393309718)))
                Next
            End Using
        End Using
        Return sb.ToString()
    End Function

    Friend Shared Function ComputeTextHash(ByVal text As String) As String
        Dim i As Integer
        Dim sb As New System.Text.StringBuilder()
        Using sha As System.Security.Cryptography.SHA256 = System.Security.Cryptography.SHA256.Create()
            Dim hash() As Byte = sha.ComputeHash(System.Text.Encoding.UTF8.GetBytes(text))
            For i = 0 To hash.Length - 1
                sb.Append(hash(i).ToString(StringResources.GetString(-393309718)))
            Next
        End Using
        Return sb.ToString()
    End Function

End Class
