Imports System.Runtime.InteropServices
Imports System.Security.Permissions

<SecurityPermission(SecurityAction.Demand, Flags:=SecurityPermissionFlag.UnmanagedCode)> _
Friend Module Helper

    ''' <summary>
    ''' Sequential layout keeps the fields in declared order so native calls and Marshal.SizeOf see
    ''' them as written; Length must hold the unmanaged size of the structure itself, which
    ''' CreateSecAttributes fills in.
    ''' </summary>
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

    ''' <summary>
    ''' Only bInheritHandle is set here; Length stays 0 and lpSecurityDescriptor stays IntPtr.Zero,
    ''' and True converts to the Integer -1.
    ''' </summary>
    Public Function Test() As SECURITY_ATTRIBUTES
        Dim mattr As New SECURITY_ATTRIBUTES With {.bInheritHandle = True}
        Return mattr
    End Function

    ''' <summary>
    ''' The descriptor is built by advapi32 from the rule string and its pointer is written straight
    ''' into lpSecurityDescriptor; that memory is native and belongs to the caller, with LocalFree
    ''' as its matching release.
    ''' </summary>
    Public Function CreateSecAttributes(ByVal AllowInheritance As Boolean, ByVal strSecurityDescriptionRules As String) As SECURITY_ATTRIBUTES
        Dim secAttributes As SECURITY_ATTRIBUTES
        ' Revision 1 is passed, and IntPtr.Zero means the descriptor's size is not requested back.
        If ConvertStringSecurityDescriptorToSecurityDescriptor(strSecurityDescriptionRules, 1, secAttributes.lpSecurityDescriptor, IntPtr.Zero) Then
            ' The size is taken after the call and reflects padding: 4 + 4 + 4 = 12 bytes on
            ' 32-bit, but 4 + 8 + 4 padded to 24 bytes on 64-bit.
            secAttributes.Length = System.Runtime.InteropServices.Marshal.SizeOf(secAttributes)
            ' False becomes 0 and True becomes -1.
            secAttributes.bInheritHandle = AllowInheritance
            Return secAttributes
        Else
            ' Any conversion failure surfaces as a general Exception whose text names a
            ' memory-mapped file, whatever the descriptor was for.
            Throw New Exception("Memory mapped-file could not be created!")
        End If
    End Function

    ''' <summary>
    ''' A null text makes GetBytes throw; a character such as "é" takes two bytes.
    ''' </summary>
    Public Function UTF8StringToBytes(ByVal text As String) As Byte()
        Return System.Text.Encoding.UTF8.GetBytes(text)
    End Function

    ''' <summary>
    ''' A missing buffer (no reply) reads as an empty string.
    ''' </summary>
    Public Function UTF8BytesToString(ByVal buffer() As Byte) As String
        If buffer Is Nothing Then Return String.Empty
        Return System.Text.Encoding.UTF8.GetString(buffer)
    End Function

    ''' <summary>
    ''' Copies a structure (e.g. a Decimal, 16 bytes) into a byte array of its unmanaged size.
    ''' </summary>
    Public Function StructToBytes(ByVal value As Object) As Byte()
        Dim buffer(Marshal.SizeOf(value) - 1) As Byte
        ' The array is pinned so the garbage collector cannot move it while native code writes to
        ' its address.
        Dim handle As GCHandle = GCHandle.Alloc(buffer, GCHandleType.Pinned)
        Try
            ' False is passed because the target is a fresh, zeroed buffer with no old contents to
            ' free.
            Marshal.StructureToPtr(value, handle.AddrOfPinnedObject, False)
        Finally
            ' Finally releases the pin even if the copy throws.
            handle.Free()
        End Try
        Return buffer
    End Function

    ''' <summary>
    ''' This is the inverse of StructToBytes; buffer must hold at least Marshal.SizeOf(structtype)
    ''' bytes, and the boxed result must be cast by the caller.
    ''' </summary>
    Public Function BytesToStruct(ByVal buffer() As Byte, ByVal structtype As Type) As Object
        Dim handle As GCHandle = GCHandle.Alloc(buffer, GCHandleType.Pinned)
        Try
            Return Marshal.PtrToStructure(handle.AddrOfPinnedObject, structtype)
        Finally
            handle.Free()
        End Try
    End Function

#Region "Win32 functions"

    <DllImport("kernel32", SetLastError:=True)> _
    Public Function LocalFree(ByVal localAllocMem As IntPtr) As IntPtr
    End Function

    ''' <summary>
    ''' LPStr marshals the rules as an ANSI string, so the runtime binds to the ANSI entry point.
    ''' </summary>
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
