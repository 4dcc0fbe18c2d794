Imports System.IO
Module Hairetsu
    'ユーザー設定用画面サイズの敷居値
    Public sArrayD() As String
    Public sArrayD2() As String
    Public sArrayD4() As String
    ''GetiSclTyp　0が指定なし、1が挿入位置単位　2が線と点、3が図面全体、4サイズ変は直接の入力
    'stDimSclData　取得スケールタイプ1の時の座標を格納
    'Class_unit.Scaleが取得スケールタイプ1の時の倍率を格納
    Public GetiSclTyp As Integer
    Public FileName As String
    ''' <summary>
    ''' 1 when the frame goes on the registered group and layer, 0 when on the chosen ones.
    ''' </summary>
    Public DefoltGY As Integer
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
