Imports System.IO
Module Hairetsu
    'ユーザー設定用画面サイズの敷居値
    Public sArrayD() As String
    Public sArrayD2() As String
    Public sArrayD4() As String
    ''' <summary>
    ''' Frame type from the first line of DATA2.ini, one of the YOUSHI values.
    ''' </summary>
    Public GetiSclTyp As Integer
    Public FileName As String
    ''' <summary>
    ''' 1 when the frame goes on the registered group and layer, 0 when on the chosen ones.
    ''' </summary>
    Public DefaultGY As Integer
    ''' <summary>
    ''' Built from the working directory when the module is first used, so later changes to that
    ''' directory do not move these files.
    ''' </summary>
    Public sFilePathJ As String = Directory.GetCurrentDirectory & "\jwc_temp.txt"
    Public sFilePathD As String = Directory.GetCurrentDirectory & "\DATA.ini"
    Public sFilePathD2 As String = Directory.GetCurrentDirectory & "\DATA2.ini"
    Public sFilePathD4 As String = Directory.GetCurrentDirectory & "\DATA4.ini"
    Public Enum YOUSHI
        A1 = 0
        A2 = 1
        A3 = 2
        A4 = 3
        A1A3 = 4
        A2A4 = 5
        Non = 6
    End Enum
End Module
