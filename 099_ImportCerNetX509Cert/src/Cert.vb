Imports System.Runtime.InteropServices
Imports System.Security.Cryptography.X509Certificates
Imports System.IO      '文件处理
Imports System.Collections

Public Class Cert
    ''' <summary>
    ''' Imports the PFX into the current user's key store, returns only certificates that carry
    ''' key provider info, then deletes the key container.
    ''' </summary>
    Public Shared Function Read(ByVal filename As String, ByVal password As String) As X509Certificate()
        Dim fs As New FileStream(filename, FileMode.Open)
        ' CInt caps the file length at Integer.MaxValue bytes.
        Dim filebytes As Byte() = New Byte(CInt(fs.Length - 1)) {}
        fs.Read(filebytes, 0, filebytes.Length)
        fs.Close()

        Dim CertBlob As New WIN32.CRYPT_DATA_BLOB
        CertBlob.cbData = filebytes.Length
        CertBlob.pbData = System.Runtime.InteropServices.Marshal.AllocHGlobal(CertBlob.cbData)
        System.Runtime.InteropServices.Marshal.Copy(filebytes, 0, CertBlob.pbData, filebytes.Length)
        Dim certst As IntPtr = WIN32.PFXImportCertStore(CertBlob, password, WIN32.CRYPT_USER_KEYSET)
        ' The blob is needed only during the import, so it is freed right after.
        System.Runtime.InteropServices.Marshal.FreeHGlobal(CertBlob.pbData)

        Dim iptr As IntPtr = IntPtr.Zero, pvData As IntPtr = IntPtr.Zero
        Dim pvDataLen As UInteger = 0
        Dim keyprov As New WIN32.CRYPT_KEY_PROV_INFO
        Dim x509certlist As New ArrayList()
        iptr = IntPtr.Zero
        While (InlineAssignHelper(iptr, WIN32.CertEnumCertificatesInStore(certst, iptr))) <> IntPtr.Zero
            If WIN32.CertGetCertificateContextProperty(iptr, WIN32.CERT_KEY_PROV_INFO_PROP_ID, IntPtr.Zero, pvDataLen) Then
                pvData = System.Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pvDataLen))
                If WIN32.CertGetCertificateContextProperty(iptr, WIN32.CERT_KEY_PROV_INFO_PROP_ID, pvData, pvDataLen) Then
                    keyprov = DirectCast(System.Runtime.InteropServices.Marshal.PtrToStructure(pvData, GetType(WIN32.CRYPT_KEY_PROV_INFO)), WIN32.CRYPT_KEY_PROV_INFO)
                    ' Mono's X509Certificate takes no native handle: the certificate is made from the context's
                    ' encoded bytes (CERT_CONTEXT pbCertEncoded, cbCertEncoded).
                    Dim encoded(System.Runtime.InteropServices.Marshal.ReadInt32(iptr, 2 * IntPtr.Size) - 1) As Byte
                    System.Runtime.InteropServices.Marshal.Copy(System.Runtime.InteropServices.Marshal.ReadIntPtr(iptr, IntPtr.Size), encoded, 0, encoded.Length)
                    Dim cert As X509Certificate = New X509Certificate(encoded)
                    x509certlist.Add(cert)
                End If
                System.Runtime.InteropServices.Marshal.FreeHGlobal(pvData)
            End If
        End While
        WIN32.CertCloseStore(certst, 0)
        Dim hp As IntPtr = IntPtr.Zero
        ' keyprov holds the last certificate that had key info; only that container is
        ' deleted, and a failure throws.
        If Not WIN32.CryptAcquireContext(hp, keyprov.ContainerName, keyprov.ProvName, keyprov.ProvType, WIN32.CRYPT_DELETEKEYSET) Then
            Throw New Exception("释放内存错误")
        End If
        Return DirectCast(x509certlist.ToArray(GetType(X509Certificate)), X509Certificate())

    End Function

    ''' <summary>
    ''' Lets the While condition assign and test iptr in one expression.
    ''' </summary>
    Private Shared Function InlineAssignHelper(Of T)(ByRef target As T, ByVal value As T) As T
        target = value
        Return value
    End Function
End Class
