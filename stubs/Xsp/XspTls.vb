' Stand-in for the TLS types of Mono.Security that Debian's xsp4 4.2 names and Mono 6.8 no longer has,
' so that xsp4 starts (it serves plain HTTP only: these types do no SSL).
' Run as a program, it writes a copy of xsp4.exe whose references to those types point at this assembly:
'   mono XspTls.exe /usr/lib/mono/4.5/xsp4.exe bin/xsp4.exe
Imports System.IO
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports Mono.Cecil

Namespace Mono.Security.Protocol.Tls
    Public Enum SecurityProtocolType
        [Default] = &HC0000000
        Ssl2 = 12
        Ssl3 = 48
        Tls = 192
    End Enum

    Public Delegate Function PrivateKeySelectionCallback(certificate As X509Certificate, targetHost As String) As AsymmetricAlgorithm
    Public Delegate Function CertificateValidationCallback(certificate As X509Certificate, certificateErrors As Integer()) As Boolean

    Public MustInherit Class SslStreamBase
        Inherits MemoryStream

        Public ReadOnly Property CipherStrength As Integer
        Public ReadOnly Property KeyExchangeStrength As Integer
    End Class

    Public Class SslServerStream
        Inherits SslStreamBase

        Public Sub New(stream As Stream, serverCertificate As X509Certificate, clientCertificateRequired As Boolean, ownsStream As Boolean)
            Throw New NotSupportedException("SSL is not available in this stand-in.")
        End Sub

        Public Property PrivateKeyCertSelectionDelegate As PrivateKeySelectionCallback
        Public Property ClientCertValidationDelegate As CertificateValidationCallback
    End Class
End Namespace

Module Patcher
    Sub Main(args As String())
        Dim xsp = AssemblyDefinition.ReadAssembly(args(0))
        Dim stub = AssemblyNameReference.Parse(GetType(Patcher).Assembly.FullName)
        xsp.MainModule.AssemblyReferences.Add(stub)
        For Each ref In xsp.MainModule.GetTypeReferences()
            If ref.Namespace = "Mono.Security.Protocol.Tls" Then ref.Scope = stub
        Next
        xsp.Name.PublicKey = Nothing
        xsp.MainModule.Attributes = xsp.MainModule.Attributes And Not ModuleAttributes.StrongNameSigned
        xsp.Write(args(1))
    End Sub
End Module
