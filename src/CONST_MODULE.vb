''' <summary>
''' Shared constants for a WAV splitting tool: progress and error messages for the user, default
''' settings held as text, numeric thresholds, and small integer codes for file types, channels and
''' silence state. Every member is a compile-time constant, so a change here reaches each place that
''' reads it.
''' </summary>
Module const_module

    ''' <summary>
    ''' Read as a .NET numeric format, "00" pads to at least two digits, so 3 renders as "03" and 12
    ''' stays "12".
    ''' </summary>
    Public Const WAV_SUB As String = "-.wav"
    Public Const WAV_FORMAT As String = "00"

    Public Const DISC_PROCS_001 As String = "無音ﾃﾞｰﾀ ｻﾝﾌﾟﾘﾝｸﾞ中..."
    Public Const DISC_PROCS_002 As String = "無音ﾃﾞｰﾀ ｻﾝﾌﾟﾘﾝｸﾞ中断．"
    Public Const DISC_PROCS_003 As String = "無音ﾃﾞｰﾀ ｻﾝﾌﾟﾘﾝｸﾞ完了．"
    Public Const DISC_PROCS_004 As String = "分割位置を検索中..."
    ''' <summary>
    ''' DISC_PROCS_005 and DISC_PROCS_006 are the two halves of one sentence reporting the track
    ''' count, with the number placed between them.
    ''' </summary>
    Public Const DISC_PROCS_005 As String = "分割位置を確定しました．分割曲数は "
    Public Const DISC_PROCS_006 As String = " 曲です ．"
    Public Const DISC_PROCS_007 As String = "分割位置検索中断．"
    Public Const DISC_PROCS_008 As String = "分割ファイルを作成中..."
    Public Const DISC_PROCS_009 As String = "分割完了．"
    Public Const DISC_PROCS_010 As String = "blocks searched."
    Public Const DISC_PROCS_011 As String = "blocks searching..."
    Public Const DISC_PROCS_012 As String = "done..."
    Public Const DISC_PROCS_013 As String = "finish."
    Public Const DISC_PROCS_014 As String = ""
    Public Const DISC_PROCS_015 As String = ""

    ''' <summary>
    ''' The same values appear as text in SC_006 and SC_007, so a change here should be made there
    ''' as well.
    ''' </summary>
    Public Const SILENTTIME As Double = 1.2
    Public Const SILENT_RATIO As Double = 1.4

    ''' <summary>
    ''' -1 cannot collide with any count or index that starts at 0, which keeps "not set" apart from
    ''' the initial value.
    ''' </summary>
    Public Const DATA_NO_SET As Integer = -1
    Public Const DATA_INIT_SET As Integer = 0

    Public Const SC_001 As String = "無音しきい値掛率"
    Public Const SC_002 As String = "無音時間(s)"
    Public Const SC_003 As String = "ｻﾝﾌﾟﾘﾝｸﾞﾚｰﾄ(Hz)"

    Public Const SC_004 As String = "無音WAVﾌｧｲﾙを選択またはD＆Dして下さい．"
    Public Const SC_005 As String = "分割するWAVﾌｧｲﾙを選択またはD＆Dして下さい．"

    Public Const SC_006 As String = "1.2"
    Public Const SC_007 As String = "1.4"
    ''' <summary>
    ''' These are the only two rates that ERR_WAV_SMPL names as supported.
    ''' </summary>
    Public Const SL_441 As String = "44100"
    Public Const SL_480 As String = "48000"

    Public Const BUFUNIT As Integer = 10

    ''' <summary>
    ''' The channel codes and the silence codes share the values 0 and 1, so only the context tells
    ''' them apart.
    ''' </summary>
    Public Const STATUS_CH0 As Integer = 0
    Public Const STATUS_CH1 As Integer = 1
    Public Const STATUS_SILENT As Integer = 0
    Public Const STATUS_NONE_SILENT As Integer = 1

    Public Const TITLE_ERR_MSG As String = "エラー"
    Public Const FILE_SELECT_MSG As String = "WAVファイル(*.wav)|*.wav|すべてのファイル(*.*)|*.*"
    Public Const FILE_SELECT_MSG2 As String = "*.wav"
    Public Const FILE_SELECT_MSG3 As String = "*.wav"

    Public Const ERR_MSG_001 As String = "ERR_001 : WAVEﾌｧｲﾙ(Windows RIFF)ではありません．"
    Public Const ERR_MSG_002 As String = "ERR_002 : ﾌｫｰﾏｯﾄが異なります．ﾘﾆｱPCM(Windows RIFF)のみｻﾎﾟｰﾄです．"
    Public Const ERR_MSG_003 As String = "ERR_003 : 無音WAVﾌｧｲﾙを選択していません．"
    Public Const ERR_MSG_004 As String = "ERR_004 : ｻﾝﾌﾟﾘﾝｸﾞﾚｰﾄを選択して下さい．"
    Public Const ERR_MSG_005 As String = "ERR_005 : 無音しきい値掛率を選択していません．"
    Public Const ERR_MSG_006 As String = "ERR_006 : 分割WAVﾌｧｲﾙを選択していません．"
    Public Const ERR_MSG_007 As String = "ERR_007 : 無音ﾃﾞｰﾀをｻﾝﾌﾟﾘﾝｸﾞしていません．"
    Public Const ERR_MSG_008 As String = "ERR_008 : 無音時間を選択して下さい．"
    Public Const ERR_MSG_009 As String = "ERR_009 : 分割できません．"
    Public Const ERR_MSG_010 As String = "ERR_010 : ﾌｧｲﾙｻｲｽﾞが2GBを超えています．"

    Public Const ERR_WAV_RIFF As String = "ERR_100 : RIFFヘッダが存在しません．"
    Public Const ERR_WAV_WAVE As String = "ERR_101 : WAVEヘッダが存在しません．"
    Public Const ERR_WAV_FMTC As String = "ERR_102 : fmtチャンクが宣言されていません．"
    Public Const ERR_WAV_FOMT As String = "ERR_103 : フォーマットIDが異なります．"
    Public Const ERR_WAV_STRO As String = "ERR_104 : ステレオデータではありません．"
    Public Const ERR_WAV_SMPL As String = "ERR_105 : サンプリングレートが異なります．(44.1kHz・48kHzのみ対応)"
    Public Const ERR_WAV_BITR As String = "ERR_105 : ビットレートが異なります．(16bitのみ対応)"
    Public Const ERR_WAV_DATA As String = "ERR_106 : リニアPCMではありません．"

    ''' <summary>
    ''' An ID3v1 tag is a 128-byte block at the end of an MP3 file that begins with "TAG".
    ''' </summary>
    Public Const TAGID As String = "TAG"
    Public Const TAG_SIZE As Integer = 128
    ''' <summary>
    ''' The codes are -1 for an error, 0 for no type, 1 for WAV and 2 for MP3.
    ''' </summary>
    Public Const FT_ERR As Integer = -1
    Public Const FT_NOP As Integer = 0
    Public Const FT_WAV As Integer = 1
    Public Const FT_MP3 As Integer = 2

    Public Const CNT_MIN As Integer = 0
    Public Const CNT_STEP As Integer = 1
    Public Const CNT_STEP2 As Integer = 2

    ''' <summary>
    ''' A RIFF WAVE file starts with "RIFF" at byte 0 and "WAVE" at byte 8, with a four-byte size
    ''' between them.
    ''' </summary>
    Public Const WAV_RIFF As String = "RIFF"
    Public Const WAV_WAVE As String = "WAVE"

End Module
