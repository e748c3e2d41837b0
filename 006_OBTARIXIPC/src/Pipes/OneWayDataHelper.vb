Namespace Pipes
Friend Delegate Sub OneWayDataHandler(ByVal sender As Object, ByVal e As OneWayDataEventArgs)

''' <summary>
''' Keeps one byte array given at construction and hands that same array to every SendData
''' subscriber each time RaiseSendDataEvent runs.
''' </summary>
Friend Class OneWayDataHelper

#Region "Events"

    Public Event SendData As OneWayDataHandler

#End Region

#Region "Private fields"

    Private _buffer() As Byte

#End Region

#Region "Constructor"

    Public Sub New(ByVal buffer() As Byte)
        _buffer = buffer
    End Sub

#End Region

#Region "Public methods"

    ''' <summary>
    ''' With no subscribers nothing happens; each raise builds new args around the same array, so
    ''' contents a handler edits are seen by later raises.
    ''' </summary>
    Public Sub RaiseSendDataEvent()
        'raise data
        RaiseEvent SendData(Me, New OneWayDataEventArgs(_buffer))
    End Sub

#End Region

End Class

Friend Class OneWayDataEventArgs
    Inherits EventArgs

#Region "Constructor"

    ''' <summary>
    ''' Leaves Buffer as Nothing until it is set.
    ''' </summary>
    Sub New()

    End Sub

    Sub New(ByVal buffer() As Byte)
        _buffer = buffer
    End Sub

#End Region

#Region "Private fields"

    Private _buffer() As Byte

#End Region

#Region "Properties"

    ''' <summary>
    ''' Setting Buffer replaces only this argument's array, not the helper's own.
    ''' </summary>
    Property Buffer() As Byte()
        Set(ByVal value() As Byte)
            _buffer = value
        End Set
        Get
            Return (_buffer)
        End Get
    End Property

#End Region

End Class
End Namespace
