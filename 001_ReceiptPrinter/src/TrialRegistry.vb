''' <summary>
''' Keeps a date string in the current user's registry under key "bjnmpr" and uses it to decide
''' whether IsExpired returns True. The value is stored twice, and each copy is DES-encrypted with a
''' different machine-derived key: the disk signature from recpu and GetHardwareCode. IsExpired
''' reads both copies through rebjde. If both are empty it asks a SessionClient for a value and
''' saves it with sabjde; if the copies differ it rewrites both from the surviving one. encrypt and
''' decrypt mirror each other and pass hex text between them.
''' </summary>
Public Class TrialRegistry
    Structure StoredKeys
        Public cpu As String
        Public CpuKey As String
    End Structure

    Public Function IsExpired() As Boolean
        Dim cy As StoredKeys = rebjde() '获取串号
        Dim na As String = ""


        ' Both fields are empty when the values are absent or fail to decrypt under this machine's
        ' keys, or when the registry read throws, because rebjde and decrypt turn every failure
        ' into "".
        If cy.cpu = "" And cy.CpuKey = "" Then
            '不论有还是没有日期均重新进行创建
            Dim d As New Talsanix.obtanor.SessionClient
            na = d.ReadAccount(recpu(), GetHardwareCode())
            sabjde(na) '返回一个第一次日期
        Else    '校验是否被更改过
            ' The disk-signature copy takes priority, and the hardware-code copy is used only when
            ' the first is empty.
            If cy.cpu = "" Then na = cy.CpuKey Else na = cy.cpu

            ' If one copy was deleted or altered, both are rewritten from na so the next call sees
            ' matching values.
            If Not cy.cpu = cy.CpuKey Then
                sabjde(na)
            End If
        End If

        Dim dtma, dltm As Date
        ' na must be text that CDate can parse, otherwise this throws out of IsExpired.
        dtma = CDate(na)
        dltm = CDate(Format(20100131, "0000-00-00"))

        If dtma > dltm Then
            ' DateDiff counts whole days from now to dtma, so the result is True only when the
            ' stored date is more than 31 days ahead of today; for example, 40 days ahead gives 40
            ' > 31.
            If DateDiff("d", Date.Now, dtma) > 31 Then
                Return True
            End If
        End If
        Return False
    End Function
    Private Function rebjde() As StoredKeys
        Dim cy As StoredKeys
        Try
            Dim reu As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser '获取注册表根分支
            Dim reume As Microsoft.Win32.RegistryKey = reu.OpenSubKey("bjnmpr", True)
            If reume Is Nothing Then reume = reu.CreateSubKey("bjnmpr")
            Dim builder As System.Text.StringBuilder = New System.Text.StringBuilder()

            ' A missing value arrives as Nothing, which makes decrypt fail inside its own Try, so
            ' the field becomes "".
            cy.cpu = decrypt(reume.GetValue("bjda1"), recpu())
            cy.CpuKey = decrypt(reume.GetValue("bjda2"), GetHardwareCode())
        Catch ex As Exception
            cy.cpu = ""
            cy.CpuKey = ""
            Return cy
        End Try
        Return cy
    End Function
    ''' <summary>
    ''' Returns False on failure, but IsExpired ignores the result.
    ''' </summary>
    Private Function sabjde(ByVal de As String) As Boolean
        Try
            Dim reu As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser '获取注册表根分支
            Dim reume As Microsoft.Win32.RegistryKey = reu.OpenSubKey("bjnmpr", True)
            If reume Is Nothing Then reume = reu.CreateSubKey("bjnmpr")

            reume.SetValue("bjda1", encrypt(de, recpu()))
            reume.SetValue("bjda2", encrypt(de, GetHardwareCode())) '一个字符串是注册日期，另一个字符串是注册日期+序列号（判断是否被删除的）
        Catch ex As Exception
            Return False
        End Try

        Return True
    End Function
    Public Function decrypt(ByVal ptodecrypt As String, ByVal skey As String) As String
        Try
            ' Padding with the 8-character suffix and then cutting to 8 always yields an 8-byte
            ' DES key, so a 3-character key takes the suffix's first 5 characters.
            skey = skey & "pbz@pfg8"
            skey = Mid(skey, 1, 8)
            Dim des As New Security.Cryptography.DESCryptoServiceProvider()
            Dim len As Integer
            ' The input is hex with two characters per byte, so "a1b2" gives len 1 and fills
            ' indices 0 and 1.
            len = ptodecrypt.Length / 2 - 1
            Dim inputByteArray(len) As Byte
            Dim x, i As Integer
            For x = 0 To len
                i = Convert.ToInt32(ptodecrypt.Substring(x * 2, 2), 16)
                inputByteArray(x) = CType(i, Byte)
            Next

            'Key和IV向量必须1-1匹配，IV向量是Key的复制
            des.Key = System.Text.ASCIIEncoding.ASCII.GetBytes(skey)
            ' The key bytes are reused as the IV, matching encrypt.
            des.IV = System.Text.ASCIIEncoding.ASCII.GetBytes(skey)
            Dim ms As New System.IO.MemoryStream()
            Dim cs As New Security.Cryptography.CryptoStream(ms, des.CreateDecryptor(),
            Security.Cryptography.CryptoStreamMode.Write)
            cs.Write(inputByteArray, 0, inputByteArray.Length)
            ' Removing the padding usually throws on a wrong key or corrupt input, and that is
            ' caught below as "".
            cs.FlushFinalBlock()
            ' Encoding.Default must match the encoding used in encrypt.
            Return (System.Text.Encoding.Default.GetString(ms.ToArray()))
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' A 10-character ASCII date pads to one 16-byte ciphertext and comes back as 32 lowercase hex
    ''' characters; it returns "" on error.
    ''' </summary>
    Public Function encrypt(ByVal ptoencrypt As String, ByVal skey As String) As String '加密方法
        Try
            skey = skey & "pbz@pfg8"
            skey = Mid(skey, 1, 8)
            '加密密钥
            Dim desp As New Security.Cryptography.DESCryptoServiceProvider
            Dim eptoencrypt() As Byte = System.Text.Encoding.Default.GetBytes(ptoencrypt)
            '设置密钥及密钥向量
            desp.Key = System.Text.ASCIIEncoding.ASCII.GetBytes(skey)
            desp.IV = System.Text.ASCIIEncoding.ASCII.GetBytes(skey)
            Dim cs As System.IO.MemoryStream = New System.IO.MemoryStream
            Dim css As Security.Cryptography.CryptoStream =
            New Security.Cryptography.CryptoStream(cs, desp.CreateEncryptor,
            Security.Cryptography.CryptoStreamMode.Write)
            '写入到加密流中
            css.Write(eptoencrypt, 0, eptoencrypt.Length)
            css.FlushFinalBlock()

            Dim sb As New System.Text.StringBuilder
            Dim b As Byte
            For Each b In cs.ToArray
                ' x2 writes each byte as exactly two digits, the layout decrypt parses.
                sb.AppendFormat("{0:x2}", b)
            Next
            Return sb.ToString
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Private Function recpu() As String
        Dim moc As New Management.ManagementObjectSearcher("select * from win32_diskdrive")
        Dim chuanh As UInteger
        For Each mom As Management.ManagementObject In moc.Get
            ' Each pass overwrites chuanh, so only the last drive listed counts, and with no
            ' drives the result is "0".
            chuanh = mom("signature")
        Next
        Return chuanh.ToString
    End Function
    Private Function revz() As String
        Dim moc As New Management.ManagementObjectSearcher("select * from win32_processor")
        Dim chuanh As String = ""
        For Each mom As Management.ManagementObject In moc.Get
            chuanh = mom("processorid")
        Next
        Return chuanh.ToString
    End Function

End Class
