Imports System.Runtime.InteropServices
Imports System.Security.Permissions

<SecurityPermission(SecurityAction.Demand, Flags:=SecurityPermissionFlag.UnmanagedCode)> _
Friend Module Helper

    <StructLayout(LayoutKind.Sequential)> _
    Public Structure SECURITY_ATTRIBUTES
        Public Length As Integer
        Public lpSecurityDescriptor As IntPtr
        Public bInheritHandle As Integer
    End Structure

    Public Structure SECURITY_DESCRIPTOR
        Public R1 As Byte
        Public R2 As Byte
        Public Control As Integer
        Public Owner As IntPtr
        Public Group As IntPtr
        Public SACL As IntPtr
        Public DACL As IntPtr
    End Structure

    Public Function Test() As SECURITY_ATTRIBUTES
        Dim mattr As New SECURITY_ATTRIBUTES With {.bInheritHandle = True}
        Return mattr
    End Function

    Public Function CreateSecAttributes(ByVal AllowInheritance As Boolean, ByVal strSecurityDescriptionRules As String) As SECURITY_ATTRIBUTES
        Dim secAttributes As SECURITY_ATTRIBUTES
        If ConvertStringSecurityDescriptorToSecurityDescriptor(strSecurityDescriptionRules, 1, secAttributes.lpSecurityDescriptor, IntPtr.Zero) Then
            secAttributes.Length = System.Runtime.InteropServices.Marshal.SizeOf(secAttributes)
            secAttributes.bInheritHandle = AllowInheritance
            Return secAttributes
        Else
            Throw New Exception("Memory mapped-file could not be created!")
        End If
    End Function

#Region "Win32 functions"

    <DllImport("kernel32", SetLastError:=True)> _
    Public Function LocalFree(ByVal localAllocMem As IntPtr) As IntPtr
    End Function

    <DllImport("advapi32", SetLastError:=True)> _
    Public Function ConvertStringSecurityDescriptorToSecurityDescriptor(<MarshalAs(UnmanagedType.LPStr)> ByVal strSecurityDescriptor As String, ByVal version As Integer, ByRef pSecurityDescriptor As IntPtr, ByVal securityDescriptorSize As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' GetLastError code
    ''' </summary>
    ''' <returns>Last error code</returns>
    <DllImport("kernel32")> _
    Friend Function GetLastError() As Integer
    End Function

#End Region

End Module
