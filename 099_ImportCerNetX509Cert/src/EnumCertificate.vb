Imports System.Runtime.InteropServices
Imports System.Text

''' <summary>
''' P/Invoke declarations for crypt32, advapi32 and kernel32.
''' </summary>
Public Class WIN32
    <StructLayout(LayoutKind.Sequential)> _
    Public Structure CRYPT_DATA_BLOB
        Public cbData As Integer '字符个数
        Public pbData As IntPtr '指向这个字符串的指针
    End Structure

    ''' <summary>
    ''' Sequential layout and field order must match the native structure, since Read fills it
    ''' with PtrToStructure from the property buffer.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)> _
    Public Structure CRYPT_KEY_PROV_INFO
        ''' <summary>
        ''' PtrToStructure copies these strings into managed strings, so they stay valid after
        ''' the buffer is freed.
        ''' </summary>
        <MarshalAs(UnmanagedType.LPWStr)> Public ContainerName As String
        <MarshalAs(UnmanagedType.LPWStr)> Public ProvName As String
        Public ProvType As UInteger
        Public Flags As UInteger
        Public ProvParam As UInteger
        Public rgProvParam As IntPtr
        Public KeySpec As UInteger
    End Structure


    ''' <summary>
    ''' Makes PFXImportCertStore put the private keys in the current user's key store.
    ''' </summary>
    Public Const CRYPT_USER_KEYSET As UInteger = &H1000
    ''' <summary>
    ''' Property holding the key container name and provider of a certificate.
    ''' </summary>
    Public Const CERT_KEY_PROV_INFO_PROP_ID As UInteger = 2
    ''' <summary>
    ''' Tells CryptAcquireContext to delete the named container instead of opening it.
    ''' </summary>
    Public Const CRYPT_DELETEKEYSET As UInteger = 16

    'Win32 API
    <DllImport("crypt32.dll", SetLastError:=True)> _
    Public Shared Function PFXImportCertStore(ByRef pPfx As CRYPT_DATA_BLOB, <MarshalAs(UnmanagedType.LPWStr)> ByVal szPassword As String, ByVal dwFlags As UInteger) As IntPtr
    End Function

    <DllImport("crypt32.dll", SetLastError:=True)> _
    Public Shared Function PFXIsPFXBlob(ByRef pPfx As CRYPT_DATA_BLOB) As Boolean
    End Function

    <DllImport("crypt32.dll", SetLastError:=True)> _
    Public Shared Function PFXVerifyPassword(ByRef pPfx As CRYPT_DATA_BLOB, <MarshalAs(UnmanagedType.LPWStr)> ByVal szPassword As String, ByVal dwFlags As UInteger) As Boolean
    End Function

    ''' <summary>
    ''' Passing the previous context frees it; returns IntPtr.Zero after the last certificate.
    ''' </summary>
    <DllImport("CRYPT32.DLL", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Public Shared Function CertEnumCertificatesInStore(ByVal storeProvider As IntPtr, ByVal prevCertContext As IntPtr) As IntPtr
    End Function

    <DllImport("CRYPT32.DLL", SetLastError:=True)> _
    Public Shared Function CertCloseStore(ByVal hCertStore As IntPtr, ByVal dwFlags As UInteger) As Boolean
    End Function

    ''' <summary>
    ''' Call first with pvData as IntPtr.Zero to get the needed size in pcbData, then again with
    ''' a buffer of that size.
    ''' </summary>
    <DllImport("CRYPT32.DLL", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Public Shared Function CertGetCertificateContextProperty(ByVal pCertContext As IntPtr, ByVal dwPropId As UInteger, ByVal pvData As IntPtr, ByRef pcbData As UInteger) As Boolean
    End Function

    <DllImport("advapi32.dll", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Friend Shared Function CryptAcquireContext(ByRef hProv As IntPtr, <MarshalAs(UnmanagedType.LPWStr)> ByVal container As String, <MarshalAs(UnmanagedType.LPWStr)> ByVal provider As String, ByVal provType As UInteger, _
        ByVal flags As UInteger) As Boolean
    End Function

    <DllImport("Kernel32.dll", CharSet:=CharSet.Auto, ExactSpelling:=True)> _
    Public Shared Function GetLastError() As UInteger
    End Function

    ''' <summary>
    ''' The StringBuilder must have room for cch characters; the return value counts the
    ''' terminating null.
    ''' </summary>
    <DllImport("crypt32.dll", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Public Shared Function CertGetNameString(ByVal CertContext As IntPtr, _
        ByVal lType As UInteger, _
        ByVal lFlags As UInteger, _
        ByVal pTypeParameter As IntPtr, _
        ByVal str As StringBuilder, _
        ByVal cch As UInteger _
        ) As UInteger
    End Function

    <DllImport("CRYPT32.DLL", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Public Shared Function CryptAcquireCertificatePrivateKey(ByRef pCert As IntPtr, ByVal dwFlags As UInteger, _
        ByVal pvReserved As Object, ByRef phCryptProv As Object, ByRef pdwKeySpec As UInteger, ByRef pfCallerFreeProv As Boolean) As Boolean
    End Function


    ''' <summary>
    ''' Handles below are UInteger; out parameters are IntPtr, so the caller passes memory for
    ''' the result.
    ''' </summary>
    <DllImport("advapi32.dll")> _
    Public Shared Function CryptGetProvParam(ByVal hProv As UInteger, ByVal dwParam As UInteger, ByVal pbData As Byte(), ByVal pdwDataLen As IntPtr, ByVal dwFlags As UInteger) As Boolean
    End Function

    <DllImport("advapi32.dll")> _
    Public Shared Function CryptGetUserKey(ByVal hProv As UInteger, ByVal dwKeySpec As UInteger, ByVal phUserKey As IntPtr) As Boolean
    End Function

    <DllImport("advapi32.dll")> _
    Public Shared Function CryptGenKey(ByVal hProv As UInteger, ByVal Algid As UInteger, ByVal dwFlags As UInteger, ByVal phKey As IntPtr) As Boolean
    End Function
    <DllImport("advapi32.dll")> _
    Public Shared Function CryptCreateHash(ByVal hProv As UInteger, ByVal Algid As UInteger, ByVal hKey As UInteger, ByVal dwFlags As UInteger, ByVal phHash As IntPtr) As Boolean
    End Function

    <DllImport("advapi32.dll")> _
    Public Shared Function CryptHashData(ByVal hHash As UInteger, ByVal pbData As Byte(), ByVal dwDataLen As UInteger, ByVal dwFlags As UInteger) As Boolean
    End Function

    <DllImport("advapi32.dll")> _
    Public Shared Function CryptDeriveKey(ByVal hProv As UInteger, ByVal Algid As UInteger, ByVal hBaseData As UInteger, ByVal dwFlags As UInteger, ByVal phKey As IntPtr) As Boolean
    End Function

    <DllImport("advapi32.dll")> _
    Public Shared Function CryptDestroyHash(ByVal hHash As UInteger) As Boolean
    End Function
    <DllImport("advapi32.dll")> _
    Public Shared Function CryptDestroyKey(ByVal hKey As UInteger) As Boolean
    End Function

    <DllImport("advapi32.dll")> _
    Public Shared Function CryptReleaseContext(ByVal hProv As UInteger, ByVal dwFlags As UInteger) As UInteger
    End Function

    ''' <summary>
    ''' pdwDataLen points to the data length in and the encrypted length out; dwBufLen must
    ''' cover padding added when Final is True.
    ''' </summary>
    <DllImport("advapi32.dll")> _
    Public Shared Function CryptEncrypt(ByVal hKey As UInteger, ByVal hHash As UInteger, ByVal Final As Boolean, ByVal dwFlags As UInteger, ByVal pbData As Byte(), ByVal pdwDataLen As IntPtr, ByVal dwBufLen As UInteger) As Boolean
    End Function

    <DllImport("advapi32.dll")> _
    Public Shared Function CryptDecrypt(ByVal hKey As UInteger, ByVal hHash As UInteger, ByVal Final As Boolean, ByVal dwFlags As UInteger, ByVal pbData As Byte(), ByVal pdwDataLen As IntPtr) As Boolean
    End Function
End Class

Public Class EnumCer
    Private _LastErr As String

    ''' <summary>
    ''' Must match the registered provider name exactly, or acquiring a context on it fails.
    ''' </summary>
    Private TEST_CSP_NAME As String = "FEITIAN ePassNG RSA Cryptographic Service Provider"
    Private KEY_CA_CONTAINER As String = "CSPKeyTest"
    Private PROV_RSA_FULL As UInteger = 1
    Private CRYPT_NEWKEYSET As UInteger = &H8
    Private NTE_EXISTS As UInteger = &H8009000FUI

    Public Sub New()
    End Sub

    Public ReadOnly Property LastErr As String
        Get
            Return _LastErr
        End Get
    End Property
End Class
