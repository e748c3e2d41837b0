Imports System.Runtime.InteropServices
Imports System.Threading
Imports OBTARIX.IPC.Signals
Imports System.Security.AccessControl
Imports System.Security.Permissions

Namespace SharedMemory
''' <summary>
''' Base object for write and reader objects
''' </summary>
Public MustInherit Class MemoryObject
    Implements IDisposable

#Region "Consts"

    Private Const FILE_MAP_WRITE As Short = &H2
    Private Const PAGE_READWRITE As Short = &H4
    Private Const WAIT_OBJECT As Short = &H0
    Private Const ERROR_ALREADY_EXISTS As Short = &HB7
    Private Const FILE_MAP_ALL_ACCESS As Integer = &HF001F
    Private Const SEC_ATTRIBUTES As Integer = &H0
    Private Const HFILE_NONE As Integer = &HFFFFFFFF
    Private Const MAP_SIZE_HIGH As Integer = 0
    Private Const OFFSET_HIGH As Integer = 0
    Private Const OFFSET_LOW As Integer = 0
    Private Const ACCESS_ALL As Integer = 0
    Private Const OWN_MUTEX_NO As Integer = 0
    Private Const WAIT_MAX_MUTEX As Integer = 5000
    Private Const SEMAPHORE_ACCESS_FULL As Integer = &HFFFFFFFF
    Private Const SEMAPHORE_CANT_INHERIT As Integer = &HFFFFFFFF
    Private Const SEMAPHORE_WAIT_MAX As Integer = 1000
    Private Const SLEEP_TIME As Integer = 100
    Private Const EMPTY_BYTE As Byte = &H0
    Private Const SIZE_INTEGER As Integer = 4

#End Region

#Region "Win32 Functions"

    ''' <summary>
    ''' Win32 API-vytvori objek file mapping v systemu
    ''' </summary>
    ''' <remarks>Pokud jiz existuje (cti take OpenFileMapping()), pouziva se stavajici objekt</remarks>
    <DllImport("kernel32", SetLastError:=True)> _
    Private Shared Function CreateFileMapping(ByVal hFile As IntPtr, ByRef lpFileMappingAttributes As SECURITY_ATTRIBUTES, ByVal flProtect As Integer, ByVal dwMaximumSizeHigh As Integer, ByVal dwMaximumSizeLow As Integer, ByVal lpName As String) As IntPtr
    End Function

    ''' <summary>
    ''' Win32 API-otevre objekt file mapping
    ''' </summary>
    <DllImport("kernel32", EntryPoint:="OpenFileMappingA", SetLastError:=True)> _
    Private Shared Function OpenFileMapping(ByVal lpFileMappingAttributes As Integer, ByVal bInheritHandle As Boolean, ByVal lpName As String) As Integer
    End Function

    ''' <summary>
    ''' Win32 API-mapuj sdileni pamet
    ''' </summary>
    <DllImport("kernel32", SetLastError:=True)> _
    Private Shared Function MapViewOfFile(ByVal hFileMappingObject As IntPtr, ByVal dwDesiredAccess As Integer, ByVal dwFileOffsetHigh As Integer, ByVal dwFileOffsetLow As Integer, ByVal dwNumberOfBytesToMap As Integer) As IntPtr
    End Function

    ''' <summary>
    ''' Win32 API-ukonci mapovani sdilene pameti
    ''' </summary>
    <DllImport("kernel32", SetLastError:=True)> _
    Private Shared Function UnmapViewOfFile(ByVal lpBaseAddress As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' Win32 API-vytvor mutex
    ''' </summary>
    <DllImport("kernel32", EntryPoint:="CreateMutexA", SetLastError:=True)> _
    Private Shared Function CreateMutex(ByRef lpMutexAttributes As SECURITY_ATTRIBUTES, ByVal bInitialOwner As Integer, ByVal lpName As String) As IntPtr
    End Function

    ''' <summary>
    ''' Win32 API-otevri mutex
    ''' </summary>
    <DllImport("kernel32", EntryPoint:="OpenMutexA", SetLastError:=True)> _
    Private Shared Function OpenMutex(ByVal dwDesiredAccess As Integer, ByVal bInheritHandle As Integer, ByVal lpName As String) As IntPtr
    End Function

    ''' <summary>
    ''' Win32 API-uvolni mutex
    ''' </summary>
    <DllImport("kernel32", SetLastError:=True)> _
    Private Shared Function ReleaseMutex(ByVal hMutex As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' Win32 API-vytvoř semafor
    ''' </summary>
    <DllImport("kernel32", EntryPoint:="CreateSemaphoreA", SetLastError:=True)> _
    Private Shared Function CreateSemaphore(ByRef lpSemaphoreAttributes As SECURITY_ATTRIBUTES, ByVal lInitialCount As Integer, ByVal lMaximumCount As Integer, ByVal lpName As String) As IntPtr
    End Function

    ''' <summary>
    ''' Win32 API-otevri semafor
    ''' </summary>
    <DllImport("kernel32", EntryPoint:="OpenSemaphoreA", SetLastError:=True)> _
    Private Shared Function OpenSemaphore(ByVal dwDesiredAccess As Integer, ByVal bInheritHandle As Integer, ByVal lpName As String) As IntPtr
    End Function

    ''' <summary>
    ''' Win32 API-uvolni semafor
    ''' </summary>
    <DllImport("kernel32", SetLastError:=True)> _
    Private Shared Function ReleaseSemaphore(ByVal hSemaphore As IntPtr, ByVal lReleaseCount As Integer, ByRef lpPreviousCount As Integer) As Boolean
    End Function

#End Region

#Region "Win32 read/write to pointer"

    <DllImport("kernel32", EntryPoint:="RtlMoveMemory", SetLastError:=True)> _
    Private Shared Sub CopyMemoryIBVR(ByVal Destination As IntPtr, ByRef Source As Byte, ByVal Length As Integer)
    End Sub

    <DllImport("kernel32", EntryPoint:="RtlMoveMemory", SetLastError:=True)> _
    Private Shared Sub CopyMemoryBIRV(ByRef Destination As Byte, ByVal Source As IntPtr, ByVal Length As Integer)
    End Sub

    <DllImport("kernel32", EntryPoint:="RtlMoveMemory", SetLastError:=True)> _
    Private Shared Sub CopyMemoryIIRV(ByRef Destination As Integer, ByVal Source As IntPtr, ByVal Length As Integer)
    End Sub

    <DllImport("kernel32", EntryPoint:="RtlMoveMemory", SetLastError:=True)> _
    Private Shared Sub CopyMemoryIIVR(ByVal Destination As IntPtr, ByRef Source As Integer, ByVal Length As Integer)
    End Sub

    <DllImport("kernel32", EntryPoint:="RtlMoveMemory", SetLastError:=True)> _
    Private Shared Sub CopyMemory(ByRef Destination As Byte, ByRef Source As Byte, ByVal Length As Integer)
    End Sub

#End Region

#Region "Win32 Helpers"

    ''' <summary>
    ''' Win32 API-počka než se probudí nějaký handle (signál)
    ''' </summary>
    <DllImport("kernel32", SetLastError:=True)> _
    Private Shared Function WaitForSingleObject(ByVal hHandle As IntPtr, ByVal dwMilliseconds As Integer) As Integer
    End Function

    ''' <summary>
    ''' Win32 API-uvolní systémový prostředek, zavře handler
    ''' </summary>
    <DllImport("kernel32", SetLastError:=True)> _
    Private Shared Function CloseHandle(ByVal hObject As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' Win32 API-uspi vlakno na zadanou dobu
    ''' </summary>
    <DllImport("kernel32", SetLastError:=True)> _
    Private Shared Sub Sleep(ByVal dwMilliseconds As Integer)
    End Sub

#End Region

#Region "Events"

    Public Event ValueChanged As EventHandler
    Public Event ValueReaded As EventHandler

#End Region

#Region "Internal variables"

    Private _sharedname As String
    Private _hwndFileMap As IntPtr
    Private _hwndFileMapView As IntPtr
    Private _hwndMutex As IntPtr
    Private _hwndSemaphore As IntPtr
    Private _intSemaphoresCount As Integer = 10
    Private _buffersize As Integer
    Private _mapsize As Integer
    Private _objectsdestroyed As Boolean = False
    Private _event_write As SharedEvent
    Private _event_read As SharedEvent

#End Region

    Public Sub New(ByVal sharedname As String, ByVal buffersize As Integer, Optional ByVal maxsemaphorescount As Integer = 15)
        If sharedname.Trim() = String.Empty Then
            Throw New Exception("sharename is empty!")
        ElseIf buffersize < 1 Then
            Throw New Exception("buffersize cant be less then 1!")
        ElseIf maxsemaphorescount < 1 Then
            Throw New Exception("semaphorescount cant be less then 1!")
        End If

        _intSemaphoresCount = maxsemaphorescount

        'nastav Global, pokud neni
        If sharedname.ToLower.IndexOf("global\") > -1 Then
            _sharedname = sharedname
        Else
            _sharedname = "Global\" & sharedname
        End If

        'namapuj pamet
        _mapsize = buffersize + SIZE_INTEGER
        MemoryMap(_sharedname, _mapsize)

        'precti delku bufferu
        PeekBufferLenght()

        If Not _hwndFileMap.Equals(IntPtr.Zero) Then
            'nastav eventy
            _event_write = New SharedEvent(_sharedname & "_write_event", False)
            _event_read = New SharedEvent(_sharedname & "_read_event", False)
            AddHandler _event_write.EventRaised, AddressOf _event_write_EventRaised
            AddHandler _event_read.EventRaised, AddressOf _event_read_EventRaised
        End If
    End Sub

    ''' <summary>
    ''' Ukonci mapovani a uvolni prostredky v systemu
    ''' </summary>
    Private Sub DestroySharedMemory()
        Try
            If Not _event_read Is Nothing Then
                _event_read.Dispose()
                _event_read = Nothing
            End If

            If Not _event_write Is Nothing Then
                _event_write.Dispose()
                _event_write = Nothing
            End If

            UnmapViewOfFile(_hwndFileMapView)
            CloseHandle(_hwndFileMap)
            CloseHandle(_hwndMutex)
            CloseHandle(_hwndSemaphore)

        Catch ex As Exception
            'muze se stat, ze proces jiz byl vypnut, tudiz je vse ukonceno
        Finally
            _objectsdestroyed = True
        End Try
    End Sub

    ''' <summary>
    ''' namapuje do pameti
    ''' </summary>
    Private Sub MemoryMap(ByVal strShareName As String, ByVal intSize As Integer)
        Dim saAttr As SECURITY_ATTRIBUTES
        Try
            saAttr = CreateSecAttributes(True, "D:(OA;OI;GAFA;;;WD)")

            'namapuj pamet
            If _hwndFileMap.Equals(IntPtr.Zero) Then
                _hwndFileMap = CreateFileMapping(New IntPtr(HFILE_NONE), saAttr, PAGE_READWRITE, MAP_SIZE_HIGH, intSize, String.Format("{0}.map", strShareName))
            End If

            'zkontroluj, zda-li existuje pamet
            If _hwndFileMap.Equals(IntPtr.Zero) Then
                Throw New Exception("Memory mapped-file could not be created!")
            End If

            'namapuj misto do naseho adr. prostoru
            _hwndFileMapView = MapViewOfFile(_hwndFileMap, FILE_MAP_ALL_ACCESS, OFFSET_HIGH, _
                OFFSET_LOW, intSize)

            'zkontroluj, zda-li existuje mapa pameti
            If _hwndFileMapView.Equals(IntPtr.Zero) Then
                Throw New Exception("Memory mapped-file could not be created!")
            End If

            'vytvor mutex
            _hwndMutex = CreateMutex(saAttr, OWN_MUTEX_NO, String.Format("{0}.mtx", strShareName))

            'zkontroluj zda-li mutex byl vytvoren
            If _hwndMutex.Equals(IntPtr.Zero) Then
                Throw New Exception("The memory map file mutex could not be created!")
            End If

            'otevri semafor
            _hwndSemaphore = OpenSemaphore(SEMAPHORE_ACCESS_FULL, SEMAPHORE_CANT_INHERIT, String.Format("{0}.sem", strShareName))

            'pokud semafor neexistuje, vytvor ho
            If _hwndSemaphore.Equals(IntPtr.Zero) Then
                _hwndSemaphore = CreateSemaphore(saAttr, _intSemaphoresCount, _intSemaphoresCount, String.Format("{0}.sem", strShareName))

                'zkontroluj vytvoreni semaforu
                If _hwndSemaphore.Equals(IntPtr.Zero) Then
                    Throw New Exception("The memory map file semaphores could not be created!")
                End If
            End If

            LocalFree(saAttr.lpSecurityDescriptor)
        Catch ex As Exception
            'ukonci mapovani
            LocalFree(saAttr.lpSecurityDescriptor)
            UnmapViewOfFile(_hwndFileMapView)
            CloseHandle(_hwndFileMap)
            CloseHandle(_hwndMutex)
            CloseHandle(_hwndSemaphore)

            'vyvolej vyjimku
            Throw New Exception("Error occures while trying to map memory!", ex)
        End Try
    End Sub

    Protected Function MemoryRead() As Byte()
        Dim intLen As Integer
        Dim intSemaphoreCount As Integer
        Dim bData() As Byte

        Try
            'OTEVRI MUTEX (cekej dokud ko-dejto nedomapuje a uvolni mutex)
            Dim intReturn As Integer
            Do
                'cekej na mutex
                intReturn = WaitForSingleObject(_hwndMutex, WAIT_MAX_MUTEX)

                'pokud se to nepovedlo, tak vem dalsi takt
                If intReturn <> WAIT_OBJECT Then Sleep(SLEEP_TIME)
            Loop Until intReturn = WAIT_OBJECT

            'uzamkni semafory
            Do
                intReturn = WaitForSingleObject(_hwndSemaphore, SEMAPHORE_WAIT_MAX)
            Loop Until intReturn = WAIT_OBJECT

            'uvolni mutex
            ReleaseMutex(_hwndMutex)

            'precitej nejdrive velikost bufferu
            CopyMemoryIIRV(intLen, _hwndFileMapView, SIZE_INTEGER)
            _buffersize = intLen

            'pokud je buffer prazdny, tak to zrus
            If intLen = 0 Then
                ReleaseSemaphore(_hwndSemaphore, 1, intSemaphoreCount)
                _event_read.RaiseEvent()
                Return Nothing
            End If

            'delka musi odpovidat namapovanemu prostoru
            If intLen < 0 OrElse intLen > _mapsize - SIZE_INTEGER Then
                ReleaseSemaphore(_hwndSemaphore, 1, intSemaphoreCount)
                Throw New Exception("Buffer length in shared memory is not valid!")
            End If

            'naplň prostor
            ReDim bData(intLen + SIZE_INTEGER - 1)

            'přečti data
            Marshal.Copy(_hwndFileMapView, bData, 0, bData.Length)

            'delku jeste skrej
            Dim bTMP(intLen - 1) As Byte

            'vloz jen to co je treba
            CopyMemory(bTMP(0), bData(SIZE_INTEGER), intLen)
            bData = bTMP

            'odemkni semafory
            ReleaseSemaphore(_hwndSemaphore, 1, intSemaphoreCount)

            'vyvolej event
            _event_read.RaiseEvent()
        Catch ex As Exception
            Throw New Exception("Error occures while trying to read from shared memory!", ex)
        End Try

        Return bData
    End Function

    Protected Sub MemoryWrite(ByVal Data() As Byte)
        If Data.Length = 0 Then
            MemoryReset()
            _event_write.RaiseEvent()
            Return
        End If

        'data musi byt v namapovanem prostoru
        If Data.Length > _mapsize - SIZE_INTEGER Then Throw New Exception("Data length is bigger than the shared memory size!")

        Dim bData() As Byte
        Try
            'vytvor datovy prostor
            ReDim bData(Data.Length + SIZE_INTEGER - 1)

            'prenes data z konstantniho pole
            CopyMemory(bData(SIZE_INTEGER), Data(0), Data.Length)

            'nastav velikost (delka pole - 4 bajty pro delku)
            Dim intLen As Integer = bData.Length - SIZE_INTEGER
            _buffersize = intLen

            'prenes velikost
            Dim bLen() As Byte = BitConverter.GetBytes(intLen)
            CopyMemory(bData(0), bLen(0), bLen.Length)

            'OTEVRI MUTEX (cekej dokud ko-dejto nedomapuje a uvolni mutex)
            Dim intReturn As Integer
            Do
                'cekej na mutex
                intReturn = WaitForSingleObject(_hwndMutex, WAIT_MAX_MUTEX)
            Loop Until intReturn = WAIT_OBJECT

            'uzamkni semafory
            Dim intSema As Integer
            Do
                intReturn = WaitForSingleObject(_hwndSemaphore, SEMAPHORE_WAIT_MAX)
                If intReturn = WAIT_OBJECT Then
                    ReleaseSemaphore(_hwndSemaphore, 1, intSema)
                    'pokud je to posledni, tak vyskoc
                    If intSema = _intSemaphoresCount - 1 Then Exit Do
                End If
            Loop

            'nacti do pameti
            CopyMemoryIBVR(_hwndFileMapView, bData(0), bData.Length)

            'uvolni mutex
            ReleaseMutex(_hwndMutex)
            _event_write.RaiseEvent()
        Catch ex As Exception
            Throw New Exception("Error occures while trying to write to shared memory!", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Vycisti buffer
    ''' </summary>
    Protected Sub MemoryReset()
        Dim intReturn As Integer

        Try
            Do
                'cekej na mutex
                intReturn = WaitForSingleObject(_hwndMutex, WAIT_MAX_MUTEX)
            Loop Until intReturn = WAIT_OBJECT

            'uzamkni semafory
            Dim intSema As Integer
            Do
                intReturn = WaitForSingleObject(_hwndSemaphore, SEMAPHORE_WAIT_MAX)

                If intReturn = WAIT_OBJECT Then
                    ReleaseSemaphore(_hwndSemaphore, 1, intSema)
                    'pokud je to posledni, tak vyskoc
                    If intSema = _intSemaphoresCount - 1 Then Exit Do
                End If
            Loop

            'vycisti pamet
            Dim intEmpty As Integer = EMPTY_BYTE
            CopyMemoryIIVR(_hwndFileMapView, intEmpty, SIZE_INTEGER)

            'uvolni mutex
            ReleaseMutex(_hwndMutex)

            _buffersize = 0
        Catch ex As Exception
            Throw New Exception("Error occures while trying to reset shared memory!", ex)
        End Try
    End Sub

    ''' <summary>
    ''' precte z memory jen hlavicku (velikost bufferu)
    ''' </summary>
    Private Sub PeekBufferLenght()
        Dim intLen As Integer
        Dim intSemaphoreCount As Integer

        Try
            'OTEVRI MUTEX (cekej dokud ko-dejto nedomapuje a uvolni mutex)
            Dim intReturn As Integer
            Do
                'cekej na mutex
                intReturn = WaitForSingleObject(_hwndMutex, WAIT_MAX_MUTEX)

                'pokud se to nepovedlo, tak vem dalsi takt
                If intReturn <> WAIT_OBJECT Then Sleep(SLEEP_TIME)
            Loop Until intReturn = WAIT_OBJECT

            'uzamkni semafory
            Do
                intReturn = WaitForSingleObject(_hwndSemaphore, SEMAPHORE_WAIT_MAX)
            Loop Until intReturn = WAIT_OBJECT

            'uvolni mutex
            ReleaseMutex(_hwndMutex)

            'precitej nejdrive velikost bufferu
            CopyMemoryIIRV(intLen, _hwndFileMapView, SIZE_INTEGER)
            _buffersize = intLen

            'odemkni semafory
            ReleaseSemaphore(_hwndSemaphore, 1, intSemaphoreCount)
        Catch ex As Exception
            Throw New Exception("Error occures while trying to read buffer size from shared memory!", ex)
        End Try
    End Sub

#Region "Properties"

    ReadOnly Property Lenght() As Integer
        Get
            Return _buffersize
        End Get
    End Property

    ReadOnly Property FMVHandle() As IntPtr
        Get
            Return _hwndFileMapView
        End Get
    End Property

    ReadOnly Property SharedName() As String
        Get
            Return _sharedname
        End Get
    End Property

#End Region

#Region "IDisposable Support"

    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        If Not _objectsdestroyed Then DestroySharedMemory()
    End Sub

#End Region

#Region "Events"

    Private Sub _event_read_EventRaised(sender As Object, e As System.EventArgs)
        RaiseEvent ValueReaded(Me, New EventArgs())
    End Sub

    Private Sub _event_write_EventRaised(sender As Object, e As System.EventArgs)
        RaiseEvent ValueChanged(Me, New EventArgs())
    End Sub

#End Region

End Class
End Namespace
