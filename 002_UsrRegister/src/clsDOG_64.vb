' Declares entry points in the native Win64dll library that read and write data at an address in
' an external lock device, and holds public fields for the current transfer. Several Declare lines
' share one native function through Alias and differ only in the managed type of the data
' argument. Callers set DogBytes and DogAddr, then pass them with a buffer or variable.
Option Explicit On



Public Class clsDOG_64

    ''' <summary>
    ''' A ByVal String reaches the native side as a character buffer. The ByRef Integer and Double
    ''' variants pass the address of the caller's variable instead.
    ''' </summary>
    Declare Function DogRead_Str Lib "Win64dll" Alias "DogRead" (ByVal DogBytes As Integer, ByVal DogAddr As Integer, ByVal DogData As String) As Integer
    Declare Function DogRead_Long Lib "Win64dll" Alias "DogRead" (ByVal DogBytes As Integer, ByVal DogAddr As Integer, ByRef DogData As Integer) As Integer
    Declare Function DogRead_Double Lib "Win64dll" Alias "DogRead" (ByVal DogBytes As Integer, ByVal DogAddr As Integer, ByRef DogData As Double) As Integer
    Declare Function DogWrite_Str Lib "Win64dll" Alias "DogWrite" (ByVal DogBytes As Integer, ByVal DogAddr As Integer, ByVal DogData As String) As Integer
    Declare Function DogWrite_Long Lib "Win64dll" Alias "DogWrite" (ByVal DogBytes As Integer, ByVal DogAddr As Integer, ByRef DogData As Integer) As Integer
    Declare Function DogWrite_Double Lib "Win64dll" Alias "DogWrite" (ByVal DogBytes As Integer, ByVal DogAddr As Integer, ByRef DogData As Double) As Integer

    ''' <summary>
    ''' Same signature and native entry point as DogRead_Long; only the managed name differs.
    ''' </summary>
    Declare Function DogRead_SN Lib "Win64dll" Alias "DogRead" (ByVal DogBytes As Integer, ByVal DogAddr As Integer, ByRef DogData As Integer) As Integer

    Public DogBytes As Integer = 0 ' 要读写的数据的字节数
    Public DogAddr As Integer = 1 ' 数据在加密锁中的起始地址
    Public DogSN As Integer = 0 ' 加密锁序列号
End Class
