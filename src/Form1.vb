' A search window for English–Japanese term dictionaries. bgWorkerReadDic reads every file of a
' dictionary set into the shared arrayTerms array. bgWorkerFindTerms then scans that array with
' isHit and passes each hit through ReportProgress to outOneEntry, which writes it into rtBox1
' with coloured matches. createFindRegex must run before each search, because isHit and
' outOneEntry read the regex fields it fills. Both workers record their label in curBgWorker for
' the stop button; the GUI is disabled before a worker starts and re-enabled by its completion
' handler. Options, window bounds and search history are loaded from a key=value ini file in
' Form1_Load and written back in Form1_Closed.
Imports System.ComponentModel
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Threading

''' <summary>
''' All program state lives in public fields so that the worker handlers, search helpers and output
''' routines can share it; a running search reads entries filled by the dictionary reader and
''' patterns filled by createFindRegex, and neither must be rebuilt while bgWorkerFindTerms runs.
''' </summary>
Public Class Form1

    ' ****** Global Constant
    Public Const APP_NAME As String = "NorreTo"
    ''' <summary>
    ''' Appended to strDicSetsPath and a set name to form the set file path, both in Form1_Load and
    ''' in getDicFilesToStr, so set names are stored and passed around without it.
    ''' </summary>
    Public Const ExtOfDicSet = ".dicset"            '辞書セットファイルの拡張子

    'Direcotryの最後に必ず \ を付加して設定する
    Public strExePath As String
    ''' <summary>
    ''' Set in Form1_Load to the per-user roaming application-data folder plus a fixed subfolder;
    ''' the ini file, the plural file and the DicSets folder are built from it by plain
    ''' concatenation, which is why the trailing backslash rule above matters.
    ''' </summary>
    Public strDataPath As String
    Public strInitPath As String
    Public strPluralPath As String
    ''' <summary>
    ''' Read from and written to the ini key LastDicPath, with "c:\" as the default; the code shown
    ''' here only carries it through.
    ''' </summary>
    Public strLastDicPath As String     '最後に開いた辞書の保存パス  initFile で保存
    Public strDicSetsPath As String

    Public curDicFileName As String     '現在開いている辞書ファイルのパス
    Public curDicSetName As String      '現在開いている辞書セット名(拡張子なし)  initFile で保存
    ''' <summary>
    ''' Filled by the reader worker with the raw text of the set file, a tab-separated list of
    ''' dictionary file paths, and printed by outInfoHeader one path per line.
    ''' </summary>
    Public curDicFiles As String        '現在開いている辞書セットのファイル名のリスト(タブ区切り)

    Public selectedFiles As String      '選択中の辞書セットのファイル名のリスト(タブ区切り)
    ''' <summary>
    ''' Counts the dictionary files that were opened and parsed; it is set only in
    ''' bgWorkerReadDic_RunWorkerCompleted, from the worker's result.
    ''' </summary>
    Public numDics As Integer           '現在開いている辞書の数

    ''' <summary>
    ''' Serves as the initial capacity of arrayTerms and as the step by which the reader grows it,
    ''' e.g. 100,000 → 200,000 → 300,000 as entries arrive.
    ''' </summary>
    Public Const MAX_TERM_ENTRY = 100000    'メモリに保持する最大語句数(一度に変更する数)
    Public curMaxTermEntry As Integer = MAX_TERM_ENTRY '現在のメモリ上の最大語句数
    ''' <summary>
    ''' A VB array declared with an upper bound, so it holds MAX_TERM_ENTRY + 1 slots (indices 0 to
    ''' 100,000); slots past numTermEntry may keep entries from an earlier load and are never read
    ''' by the search.
    ''' </summary>
    Public arrayTerms(MAX_TERM_ENTRY) As TermEntry  'メモリに保持する語句配列
    ''' <summary>
    ''' Number of valid entries at the front of arrayTerms; it changes only in the reader's
    ''' completion handler, and btnFind_Click refuses to search while it is 0.
    ''' </summary>
    Public numTermEntry As Integer = 0      '実際に読み込んだ語句数

    Public initInfo As InitFile             '初期化情報ファイル
    Public pluralInfo As PluralConvInfo     '単複自動変換情報ファイル

    Public APP_VER As String
    '検索語句、検索正規表現を保持
    Public findEng As String
    ''' <summary>
    ''' Search texts captured in btnFind_Click and again in createFindRegex; when regex search is
    ''' off, findEng is replaced by its normalized word form.
    ''' </summary>
    Public findJpn As String
    ''' <summary>
    ''' Built from findJpn by createFindRegex on every search, without case options; an empty
    ''' findJpn gives a pattern that matches every string, and bJpnCheck decides whether the pattern
    ''' is consulted at all.
    ''' </summary>
    Public rxJpn As Regex
    ''' <summary>
    ''' Exact-match pattern joining all search words with strExactMatchConnect; it is rebuilt only
    ''' when the exact-match box is checked and regex search is off.
    ''' </summary>
    Public rxEngExact As Regex
    ''' <summary>
    ''' Replaced with a new list on each search. It holds the single user pattern in regex mode, or
    ''' one \b(word)\b pattern per search word otherwise. isHit requires every pattern to match in
    ''' plain word mode, and outOneEntry uses all of them to paint English matches red.
    ''' </summary>
    Public rxEngList As List(Of Regex) = New List(Of Regex)
    ''' <summary>
    ''' The words, or word|plural pairs, that the result header lists in brackets when plural
    ''' conversion is on; a duplicate is not added twice.
    ''' </summary>
    Public strEngList As List(Of String) = New List(Of String) 'ステータスバーに表示する語句を保持
    Public rxForRegexSearch As Regex
    ''' <summary>
    ''' Pattern whose matches separate words, loaded from the ini key WordSplit and used by
    ''' calcWordNum and createFindRegex. calcWordNum needs it to match a single space, because it
    ''' counts separators after turning each run into one space.
    ''' </summary>
    Public strRegexForWordSplit As String
    ''' <summary>
    ''' Pattern placed between the words of the exact-match regex, loaded from ExactMatchConnect;
    ''' with the default, "new york" also matches "New-York" and "new/york".
    ''' </summary>
    Public strExactMatchConnect As String
    ''' <summary>
    ''' Set in btnFind_Click before createFindRegex runs, because createFindRegex reads it to decide
    ''' whether an empty English text may still proceed.
    ''' </summary>
    Public bJpnCheck As Boolean             '検索で日本語を指定していない場合はfalse
    ''' <summary>
    ''' Toggled by clicking lblJpnContains. True keeps entries whose Japanese matches rxJpn; False
    ''' keeps entries whose Japanese does not match.
    ''' </summary>
    Public bJpnContains As Boolean          '日本語が含まれている項目を検索する場合はTrue
    ''' <summary>
    ''' Raised for the duration of btnFind_Click, so that history updates, which change the combo's
    ''' selection, do not overwrite nudWordNum through cbEng_SelectedIndexChanged.
    ''' </summary>
    Public bSkipChangeWordNum As Boolean    '検索ボタンクリックによる単語数変更を実行しないならtrue
    ''' <summary>
    ''' A one-character string holding a double quote; ReadOneLineFromDelimitedText builds its quote
    ''' regexes from it.
    ''' </summary>
    Public Const charQuote As String = """"

    ''' <summary>
    ''' Each DoWork sets its Japanese label here and each completion handler clears it.
    ''' btnStop_Click compares it with the same literals to pick the worker to cancel, so the
    ''' strings must stay identical in both places.
    ''' </summary>
    Public curBgWorker As String = ""           '現在実行中のサブスレッドの名前 "": 未実行
    ''' <summary>
    ''' Set by LoadDictionaries from whether the plural file yielded any Convert rules; while True,
    ''' autoConvPlural returns "#" for every word.
    ''' </summary>
    Public bNoConvInfo As Boolean = True        '単複自動変換情報テーブルが存在しない場合 True
    Public fontName As String = "Selif"
    Public fontSize As Single = 10
    ''' <summary>
    ''' Overwritten from nudMaxFound at the start of each search; the find worker stops reporting
    ''' once this many hits have been output.
    ''' </summary>
    Public maxFind As Integer = 500         '最大検索数
    ''' <summary>
    ''' The find worker sleeps 1 ms whenever the hit index i satisfies i Mod numOutPause = 1; with
    ''' 10 this happens at i = 1, 11, 21 and so on. With 1 it never pauses, and 0 makes the Mod
    ''' raise DivideByZeroException.
    ''' </summary>
    Public numOutPause As Integer = 10      '検索結果出力中一時停止する件数(メモリに負荷がかかるため)
    ''' <summary>
    ''' When True, hits are sorted by match rate, highest first, before output; loaded from
    ''' SortMatchRate (default true) and saved on close.
    ''' </summary>
    Public bSortMatchRate As Boolean
    Public bSortDict As Boolean

    '色の定義
    Public colBlack As Color = Color.FromArgb(&H0, &H0, &H0)
    Public colBlue As Color = Color.FromArgb(&H41, &H59, &HE1)
    Public colRed As Color = Color.FromArgb(&HFF, &H45, &H0)
    Public colGreen As Color = Color.FromArgb(&HB4, &HFB, &HB4)
    Public colYellow As Color = Color.FromArgb(&HF0, &HE6, &H8C)
    Public colGreenForMatch As Color = Color.FromArgb(&HAD, &HFF, &H2F)
    Public colGreenForCurMatch As Color = Color.FromArgb(&H32, &HCD, &H32)
    Public colWhite As Color = Color.FromArgb(&HFF, &HFF, &HFF)
    Public colGray As Color = Color.FromArgb(&H80, &H80, &H80)
    '処理始まりの時間、終了時の時間、処理時間を退避する
    Public startTime As Date = New Date
    Public endTime As Date = New Date
    Public procTime As New TimeSpan

    ''' <summary>
    ''' PluralConvInfo declares its own private ConvMode with the same members, and inside that
    ''' class the name resolves to the nested one.
    ''' </summary>
    Public Enum ConvMode
        NotConvert
        Convert
    End Enum

#Region "***** class の宣言 *****"
    ''' <summary>
    ''' One dictionary record. The first five columns of a line go to engText, jpnText and the three
    ''' comments, and fileName is the source file's name without its folder. wordNum is computed
    ''' once at load by calcWordNum, so the word-count filter need not split text during a search.
    ''' </summary>
    Public Class TermEntry
        Public fileName As String
        Public engText As String
        Public jpnText As String
        Public wordNum As Integer
        Public comment1 As String
        Public comment2 As String
        Public comment3 As String
    End Class

    ''' <summary>
    ''' One Convert rule from the plural file: a case-insensitive pattern and the replacement text
    ''' applied to a matching word.
    ''' </summary>
    Public Class ConvData
        Public rxFrom As Regex
        Public strTo As String
    End Class

    ''' <summary>
    ''' A flat key=value settings store: the constructor loads the file, getValue and setValue work
    ''' on the in-memory dictionary, and nothing reaches disk until SaveToFile.
    ''' </summary>
    Public Class InitFile
        ''' <summary>
        ''' Keys are compared case-sensitively by the default comparer, so "UseRegex" and "useregex"
        ''' would be separate settings.
        ''' </summary>
        Private m_initInfo As New Dictionary(Of String, String)

        Private m_initFilePath
        Private m_strAppName
        ReadOnly Property initFilePath As String
            Get
                Return m_initFilePath
            End Get
        End Property
        ReadOnly Property AppName As String
            Get
                Return m_strAppName
            End Get
        End Property

        ''' <summary>
        ''' A missing file is not an error: the dictionary stays empty, every getValue returns its
        ''' default, and SaveToFile later creates the file at the same path.
        ''' </summary>
        Public Sub New(filePath As String, strAppName As String)
            m_initFilePath = filePath
            m_strAppName = strAppName

            If System.IO.File.Exists(filePath) Then
                Dim strInit As String = ""
                Try
                    strInit = System.IO.File.ReadAllText(filePath)
                Catch ex As Exception
                    MsgBox("iniファイル " & filePath & " の読み込みでエラーが発生しました: " & vbCrLf & ex.Message,
                                 MsgBoxStyle.Exclamation, m_strAppName)
                    ' After a read error the store stays empty but the path is kept, so the next
                    ' SaveToFile rewrites the file from whatever was set.
                    Exit Sub
                End Try
                ' Only CRLF ends a line here, so a file with bare LF line ends is read as one
                ' line, and its first "=" yields a single key.
                Dim arrayLines() As String = strInit.Split({vbCrLf}, StringSplitOptions.None)

                For Each curLine As String In arrayLines
                    Dim strName As String = ""
                    Dim strValue As String = ""
                    Dim eqPos As Integer

                    ' Splitting at the first "=" lets values contain "=" themselves, e.g.
                    ' "WordSplit=[^=]+" gives key "WordSplit" and value "[^=]+"; lines without "="
                    ' are ignored, and both sides are trimmed.
                    eqPos = curLine.IndexOf("=")
                    If eqPos >= 0 Then
                        strName = curLine.Substring(0, eqPos).Trim()
                        strValue = curLine.Substring(eqPos + 1).Trim()
                        ' Dictionary.Add raises ArgumentException for a key already present, and
                        ' this call sits outside the Try, so a key repeated in the file makes the
                        ' exception leave the constructor.
                        m_initInfo.Add(strName, strValue)
                    End If
                Next
            End If

        End Sub

        ''' <summary>
        ''' An empty stored value counts as missing, so "LastDicPath=" still yields the default
        ''' "c:\"; an empty string comes back only when the default itself is empty.
        ''' </summary>
        Public Function getValue(name As String, def As String) As String
            Dim result As String = ""

            If m_initInfo.TryGetValue(name, result) Then
                If result = "" Then
                    Return def
                Else
                    Return result
                End If
            Else
                Return def
            End If
        End Function

        ''' <summary>
        ''' Inserts or overwrites, so calling it twice for one key keeps the last value.
        ''' </summary>
        Public Sub setValue(name As String, value As String)
            If m_initInfo.ContainsKey(name) Then
                m_initInfo(name) = value
            Else
                m_initInfo.Add(name, value)
            End If
        End Sub

        ''' <summary>
        ''' Rewrites the whole file each time as UTF-8, with one "key=value" line per entry and CRLF
        ''' line ends, which is the format the constructor parses.
        ''' </summary>
        Public Sub SaveToFile()
            Dim sw As StreamWriter = Nothing
            Try
                ' False for append means the file is truncated before writing.
                sw = New StreamWriter(m_initFilePath, False, System.Text.Encoding.UTF8)

                For Each key In m_initInfo
                    sw.Write(key.Key & "=" & key.Value & vbCrLf)
                Next
            Catch ex As Exception
                MsgBox("iniファイル " & m_initFilePath & " の書き込みでエラーが発生しました: " & vbCrLf & ex.Message,
                        MsgBoxStyle.Exclamation, m_strAppName)
                Exit Sub
            Finally
                ' Also runs after a write error, so a writer that was created is always closed.
                If sw IsNot Nothing Then sw.Close()
            End Try
        End Sub
    End Class

    ''' <summary>
    ''' Parses the plural file into a list of exclusion words and a list of Convert rules, switching
    ''' between the two at header lines that start with "*".
    ''' </summary>
    Public Class PluralConvInfo
        Private m_notConvInfo As New List(Of String)
        ReadOnly Property notConvInfo() As List(Of String)
            Get
                Return m_notConvInfo
            End Get
        End Property
        Private m_convInfo As New List(Of ConvData)
        ReadOnly Property convInfo() As List(Of ConvData)
            Get
                Return m_convInfo
            End Get
        End Property

        Private m_filePath As String
        Private m_AppName As String

        Public Sub New(filePath As String, strAppName As String)
            m_filePath = filePath
            m_AppName = strAppName

            ' Lines before any header are treated as exclusion words, because parsing starts in
            ' NotConvert mode.
            Dim curMode As ConvMode = ConvMode.NotConvert

            If Not System.IO.File.Exists(filePath) Then
                MsgBox("単複自動変換情報ファイル " & filePath & " が見つかりません。この機能なしでアプリを実行します。",
                       MsgBoxStyle.Exclamation, strAppName)
                Exit Sub
            End If

            Dim strConvFile As String = ""

            Try
                strConvFile = System.IO.File.ReadAllText(filePath)
            Catch ex As Exception
                MsgBox("単複自動変換情報ファイル " & filePath & " の読み込みでエラーが発生しました: " & vbCrLf & ex.Message,
                       MsgBoxStyle.Exclamation, strAppName)
                Exit Sub
            End Try

            Dim regexErrList As New List(Of String)
            Dim arrayLines() As String = strConvFile.Split({vbCrLf}, StringSplitOptions.None)

            For Each curLine As String In arrayLines

                ' A "*" line that is neither header is skipped as a remark and leaves the current
                ' mode unchanged; header lines themselves never become data.
                If curLine.StartsWith("*") Then
                    '管理用の行は *** Not Convert *** で始まる
                    If curLine.StartsWith("*** NotConvert") Then
                        curMode = ConvMode.NotConvert
                    ElseIf curLine.StartsWith("*** Convert") Then
                        curMode = ConvMode.Convert
                    Else
                        Continue For
                    End If
                Else
                    ' Only truly empty lines are skipped; a line of spaces in the NotConvert
                    ' section trims to "" and is added to the exclusion list.
                    If curLine = "" Then Continue For

                    If curMode = ConvMode.NotConvert Then
                        ' Stored trimmed and lower-cased because autoConvPlural looks words up by
                        ' their lower-cased form.
                        m_notConvInfo.Add(curLine.Trim.ToLower)
                    ElseIf curMode = ConvMode.Convert Then
                        ' A Convert line needs at least two tab-separated columns, the pattern and
                        ' the replacement; extra columns are ignored and shorter lines are dropped
                        ' without a message. The replacement is not trimmed.
                        Dim arrayLine() As String = curLine.Split(vbTab)
                        If arrayLine.Length >= 2 Then
                            Dim cdata As New ConvData
                            Try
                                cdata.rxFrom = New Regex(arrayLine(0), RegexOptions.IgnoreCase)
                            Catch ex As Exception
                                ' A bad pattern leaves rxFrom as Nothing, so the rule is skipped
                                ' below while parsing goes on; all such messages are shown
                                ' together after the loop.
                                regexErrList.Add("正規表現「" & arrayLine(0) & "」に誤りがあります:" & vbCrLf &
                                                 ex.Message)
                            End Try
                            cdata.strTo = arrayLine(1)
                            If cdata.rxFrom IsNot Nothing Then m_convInfo.Add(cdata)
                        End If
                    End If
                End If
            Next

            If regexErrList.Count > 0 Then
                MsgBox("単複自動変換情報の正規表現に誤りが見つかりました:" & vbCrLf & String.Join(vbCrLf, regexErrList),
                       MsgBoxStyle.Exclamation, m_AppName)
            End If

        End Sub

        Private Enum ConvMode
            NotConvert
            Convert
        End Enum
    End Class

    ''' <summary>
    ''' Carries the find worker's outcome to its completion handler: the number of hits reported and
    ''' a status word naming why output stopped.
    ''' </summary>
    Private Class WorkerOutFindTerms
        Public foundNum As Integer
        Public strResult As String
    End Class

    ' 値の大きい順にソートする (float )
    Private Class NumReverseComparer
        Implements IComparer
        ''' <summary>
        ''' Used as the comparer in Array.Sort(keys, items, comparer), where it orders Single keys
        ''' descending by comparing y with x. Array.Sort is not stable, so hits with equal rates
        ''' need not keep dictionary order.
        ''' </summary>
        Public Overloads Function Compare(x As Object, y As Object) As Integer _
            Implements IComparer.Compare
            Dim nx As Single = CType(x, Single)
            Dim ny As Single = CType(y, Single)
            If x Is Nothing AndAlso y Is Nothing Then
                Return 0
            ElseIf x Is Nothing Then
                Return -1

            ElseIf y Is Nothing Then
                Return 1

            Else
                Return ny.CompareTo(nx)

            End If
        End Function
    End Class

    ''' <summary>
    ''' Carries the reader's outcome. termNum is the entry count, or -1 when the set file could not
    ''' be read and -2 when it was empty; errMsg lists per-file problems that did not stop the load.
    ''' </summary>
    Private Class WorkerOutReadDic
        Public termNum As Integer
        Public dicNum As Integer
        Public errMsg As New List(Of String)
    End Class


#End Region
#Region "***** フォーム制御関連 *****"
    ''' <summary>
    ''' Startup order matters: paths come first, then the ini store that every later getValue needs,
    ''' then history, options, font and window bounds, and last the background load of the
    ''' previously used set.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.strExePath = System.Windows.Forms.Application.StartupPath
        ' StartupPath has no trailing backslash, while menuHelp_Click appends a file name to it
        ' directly.
        If Microsoft.VisualBasic.Right(Me.strExePath, 1) <> "\" Then Me.strExePath = Me.strExePath & "\"

        Me.strDataPath = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        If Microsoft.VisualBasic.Right(Me.strDataPath, 1) <> "\" Then Me.strDataPath = Me.strDataPath & "\"
        strDataPath = strDataPath & "ValmeZo\NorreTo" & "\"

        strInitPath = strDataPath & APP_NAME & ".ini"
        strPluralPath = strDataPath & "Plural" & ".tab"
        strDicSetsPath = strDataPath & "DicSets\"

        APP_VER = My.Application.Info.Version.ToString
        Dim dotPos As Integer = APP_VER.LastIndexOf(".")
        If dotPos >= 0 Then
            APP_VER = APP_VER.Substring(0, dotPos)
        End If
        Me.Text = APP_NAME & " - Version " & APP_VER

        lblStatus.Text = ""

        ' Makes code-page encodings such as 932 available to Encoding.GetEncoding on .NET Core
        ' based runtimes; the reader asks for 932 when IsShiftJis returns True, so this must run
        ' before any dictionary is read.
        System.Text.Encoding.RegisterProvider(System.Text.CodePagesEncodingProvider.Instance)

        initInfo = New InitFile(strInitPath, APP_NAME)

        ' CreateDirectory also creates any missing parent folders, so this step sets up the whole
        ' per-user folder tree that the ini file is later written into.
        If Not System.IO.Directory.Exists(strDicSetsPath) Then
            System.IO.Directory.CreateDirectory(strDicSetsPath)
        End If

        ' History is stored as one tab-separated string per box, written by convTsComboToString on
        ' close; an empty value adds nothing.
        Dim strInfo As String = initInfo.getValue("FindEng", "")
        If strInfo <> "" Then
            Dim histItems() As String = strInfo.Split(vbTab)
            cbEng.Items.AddRange(histItems)
        End If

        strInfo = initInfo.getValue("FindJpn", "")
        If strInfo <> "" Then
            Dim histItems() As String = strInfo.Split(vbTab)
            cbJpn.Items.AddRange(histItems)
        End If

        cbJpn.ForeColor = colBlue

        strLastDicPath = initInfo.getValue("LastDicPath", "c:\")

        ' Any stored value other than the exact label "含む" selects the "does not contain" mode.
        If initInfo.getValue("JpnContains", "含む") = "含む" Then
            lblJpnContains.Text = "含む"
            bJpnContains = True
        Else
            lblJpnContains.Text = "含まない"
            bJpnContains = False
        End If

        If initInfo.getValue("UseRegex", "false").ToLower() = "true" Then ckUseRegex.Checked = True
        If initInfo.getValue("ExactCase", "false").ToLower() = "true" Then ckExactCase.Checked = True
        If initInfo.getValue("PluralAutoConv", "false").ToLower() = "true" Then ckPluralAutoConv.Checked = True
        If initInfo.getValue("ExactMatch", "false").ToLower() = "true" Then ckExactMatch.Checked = True
        If initInfo.getValue("SpecifyWordNum", "false").ToLower() = "true" Then ckSpecifyWordNum.Checked = True
        ' Val reads a leading number and returns 0 for text; assigning a value outside the
        ' control's Minimum..Maximum makes NumericUpDown raise ArgumentOutOfRangeException.
        nudWordNum.Value = Val(initInfo.getValue("WordNum", "1"))
        If initInfo.getValue("GetFromClipboard", "false").ToLower() = "true" Then ckGetFromClipboard.Checked = True
        If initInfo.getValue("GetToEng", "false").ToLower() = "true" Then rbGetToEng.Checked = True
        If initInfo.getValue("GetToJpn", "false").ToLower() = "true" Then rbGetToJpn.Checked = True
        nudMaxFound.Value = Val(initInfo.getValue("MaxFound", "500"))

        ' Defaults: word characters are ASCII letters, digits and underscore, and the connector
        ' accepts runs of dots, hyphens, slashes, apostrophes, underscores and spaces.
        strRegexForWordSplit = initInfo.getValue("WordSplit", "[^A-Za-z_0-9]+")
        strExactMatchConnect = initInfo.getValue("ExactMatchConnect", "[\.\-\/\'_ ]+")

        If initInfo.getValue("SortMatchRate", "true").ToLower() = "true" Then
            bSortMatchRate = True
        Else
            bSortMatchRate = False
        End If
        If initInfo.getValue("SortDict", "false").ToLower() = "true" Then
            bSortDict = True
        Else
            bSortDict = False
        End If

        ' Written back on close through an implicit Integer-to-String conversion.
        numOutPause = Val(initInfo.getValue("OutPause", "10"))

        fontName = initInfo.getValue("FontName", "メイリオ")
        ' The stored string is converted to Single implicitly; btnFind_Click rebuilds the font
        ' from these two values before each search.
        fontSize = initInfo.getValue("FontSize", "10")
        Dim curFont As Font = New Font(fontName, fontSize)
        rtBox1.Font = curFont

        ' The stored "True"/"False" string is converted to Boolean implicitly; the default "false"
        ' restores the saved bounds instead.
        If initInfo.getValue("WindowMaximized", "false") Then
            Me.WindowState = FormWindowState.Maximized
        Else
            Me.Width = Val(initInfo.getValue("WindowWidth", "800"))
            Me.Height = Val(initInfo.getValue("WindowHeight", "500"))
            Me.Left = Val(initInfo.getValue("WindowLeft", "50"))
            Me.Top = Val(initInfo.getValue("WindowTop", "50"))
        End If

        arrayTerms.Initialize()

        bSkipChangeWordNum = False

        ' Reloads the set used last time. LoadDictionaries only starts the background reader, so
        ' Form1_Load returns while entries are still being read, and the GUI stays disabled until
        ' the reader finishes.
        curDicSetName = initInfo.getValue("curDicSetName", "")
        If curDicSetName <> "" Then
            ' Uses the same path formula as getDicFilesToStr.
            If System.IO.File.Exists(strDicSetsPath & curDicSetName & ExtOfDicSet) Then
                ' TermEntry の読み込み (ThreadPoolで実行)
                LoadDictionaries(curDicSetName)
            Else
                MsgBox("前回使用していた辞書セット 【" & curDicSetName & "】 が存在しません。", MsgBoxStyle.Exclamation, APP_NAME)
                lblStatus.Text = "辞書が読み込まれていません"
            End If
        End If

    End Sub

    ''' <summary>
    ''' Keeps the status label 230 pixels narrower than the form, so it grows and shrinks with the
    ''' window.
    ''' </summary>
    Private Sub Form1_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        lblStatus.Width = Me.Width - 230

    End Sub

    ''' <summary>
    ''' Copies every persisted option back into the store and writes the file once at the end; a key
    ''' not set here, such as JpnContains, is written back with the value read at startup.
    ''' </summary>
    Private Sub Form1_Closed(sender As Object, e As EventArgs) Handles MyBase.Closed
        initInfo.setValue("UseRegex", ckUseRegex.Checked.ToString)
        initInfo.setValue("ExactCase", ckExactCase.Checked.ToString)
        initInfo.setValue("PluralAutoConv", ckPluralAutoConv.Checked.ToString)
        initInfo.setValue("ExactMatch", ckExactMatch.Checked.ToString)
        initInfo.setValue("SpecifyWordNum", ckSpecifyWordNum.Checked.ToString)
        initInfo.setValue("WordNum", nudWordNum.Value.ToString)
        initInfo.setValue("GetFromClipboard", ckGetFromClipboard.Checked.ToString)
        initInfo.setValue("GetToEng", rbGetToEng.Checked.ToString)
        initInfo.setValue("GetToJpn", rbGetToJpn.Checked.ToString)
        initInfo.setValue("MaxFound", nudMaxFound.Value.ToString)
        initInfo.setValue("LastDicPath", strLastDicPath)
        initInfo.setValue("curDicSetName", curDicSetName)
        initInfo.setValue("WordSplit", strRegexForWordSplit)
        initInfo.setValue("ExactMatchConnect", strExactMatchConnect)
        initInfo.setValue("OutPause", numOutPause)
        initInfo.setValue("FontName", fontName)
        initInfo.setValue("FontSize", fontSize)
        initInfo.setValue("SortMatchRate", bSortMatchRate.ToString)
        initInfo.setValue("SortDict", bSortDict.ToString)
        initInfo.setValue("FindEng", convTsComboToString(cbEng))
        initInfo.setValue("FindJpn", convTsComboToString(cbJpn))

        ' A minimized window is recorded as not maximized, so the next start opens it normally at
        ' the saved bounds.
        Select Case Me.WindowState
            Case FormWindowState.Normal, FormWindowState.Minimized
                initInfo.setValue("WindowMaximized", "False")
            Case FormWindowState.Maximized
                initInfo.setValue("WindowMaximized", "True")
        End Select

        ' Bounds are skipped while minimized, since a minimized form reports off-screen
        ' coordinates instead of its restore position; the bounds saved earlier are kept.
        If Me.WindowState <> FormWindowState.Minimized Then
            initInfo.setValue("WindowWidth", Me.Width.ToString)
            initInfo.setValue("WindowHeight", Me.Height.ToString)
            initInfo.setValue("WindowLeft", Me.Left.ToString)
            initInfo.setValue("WindowTop", Me.Top.ToString)
        End If

        initInfo.SaveToFile()
        End Sub

    ''' <summary>
    ''' Keeps a most-recent-first history: an existing copy is removed, the text is put at the top
    ''' and selected, and at most one surplus item is dropped from the end. Items [b, a] with str
    ''' "a" give [a, b]; with max 2, items [b, c] and str "a" give [a, b].
    ''' </summary>
    Public Sub setTsComboHistory(combo As ToolStripComboBox, str As String, max As Integer)
        If str = ""  Then Return

        If combo.Items.IndexOf(str) >= 0 Then
            combo.Items.Remove(str)
        End If
        combo.Items.Insert(0, str)
        combo.SelectedIndex = 0
        ' One removal suffices because each call adds at most one item.
        If combo.Items.Count > max Then
            combo.Items.RemoveAt(combo.Items.Count - 1)
        End If
    End Sub

    ''' <summary>
    ''' Applies the same history rule as setTsComboHistory to a standard ComboBox.
    ''' </summary>
    Public Sub setComboHistory(ByRef combo As ComboBox, str As String, max As Integer)
        If str = "" Then Return

        If combo.Items.IndexOf(str) >= 0 Then
            combo.Items.Remove(str)
        End If
        combo.Items.Insert(0, str)
        combo.SelectedIndex = 0
        If combo.Items.Count > max Then
            combo.Items.RemoveAt(combo.Items.Count - 1)
        End If
    End Sub

    ''' <summary>
    ''' Returns "" when nothing is selected, even if the box holds typed text.
    ''' </summary>
    Public Function getStringFromCombobox(ByRef combo As ComboBox) As String
        If combo.SelectedItem IsNot Nothing Then
            Return combo.SelectedItem.ToString
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Joins all items with tabs, e.g. [x, y, z] → "x&lt;TAB&gt;y&lt;TAB&gt;z"; Nothing or an empty
    ''' list gives "".
    ''' </summary>
    Public Function convListToTsv(ByRef lbox As ListBox) As String
        If lbox Is Nothing Then Return ""

        Dim result As String = ""
        For i As Integer = 0 To lbox.Items.Count - 1
            If i = 0 Then
                result = lbox.Items(i)
            Else
                result &= vbTab & lbox.Items(i)
            End If
        Next

        Return result
    End Function

    ''' <summary>
    ''' Joins with CRLF for message boxes, such as the reader's per-file error list; Nothing gives
    ''' "".
    ''' </summary>
    Public Function convListToCrLf(ByRef list As List(Of String)) As String
        If list Is Nothing Then Return ""

        Dim result As String = ""
        For i As Integer = 0 To list.Count - 1
            If i = 0 Then
                result = list(i)
            Else
                result &= vbCrLf & list(i)
            End If
        Next

        Return result
    End Function

    ''' <summary>
    ''' Counts words by turning every separator run into one space, trimming, and counting the
    ''' remaining separators plus one. With the default pattern, "New-York  city!" → "New York city
    ''' " → "New York city" → 2 matches → 3. An empty or all-separator string yields 1.
    ''' </summary>
    Public Function calcWordNum(ByRef strTarget As String) As Integer
        Dim rxSplit As Regex
        Try
            rxSplit = New Regex(strRegexForWordSplit)
        Catch ex As Exception
            MsgBox("単語数の算出で内部エラー: " & ex.Message, MsgBoxStyle.Exclamation, APP_NAME)
            Return 0
        End Try

        ' Turning separators into spaces lets Trim drop leading and trailing ones: "...cat!" → "
        ' cat " → "cat" gives 1 word, where counting the raw separators would give 3.
        Dim strReplaced As String = rxSplit.Replace(strTarget, " ")
        strReplaced = strReplaced.Trim()
        Return rxSplit.Matches(strReplaced).Count + 1
    End Function

#End Region
#Region "***** 辞書の読み込み *****"

    ' DelimitedTextファイルを読み込んで、TermEntry にセットする関数
    ' delimChar :行内の区切り文字  　",": CSV,   vbTab: TSV
    ' 1行読んだときは..
    ' 返り値: 分割された文字列の配列
    ' text(ByRef)： CRLFを除いた残りの文字列
    ' start:   読み取り文字開始位置(0スタート)  strText のサイズを超えた場合, 超えた位置を返す
    ' textLength : 1行分の文字数  (1行分の文字列=text.SubString(start, textLength))
    Public Function ReadOneLineFromDelimitedText(ByRef text As String, startPos As Integer, ByRef textLength As Integer,
                                                 delimChar As String) As String()
        '
        ' file 構成
        ' (1) フィールドでないという意味で改行文字(CRLF, LF, CR)があった場合... (1行の終了を表す)
        ' (2) フィールドは 区切り文字 が現れる前まで)
        ' (3) フィールドが """" で始まったら、"""""以外の""" が現れるまで (区切り文字は無視)     dq = 0, notdq = 1, str= 1
        ' (4) (3)以外の " " が途中に現れた場合 """"""以外は " が単体で現れることはない前提    str = 0
        ' (5) 連続する """" はエスケープ   (対応しない: 区切り文字まで読む)

        ' 注意: 1文字ずつ探す文字が増えるのでパフォーマンスチェックが必要
        Dim rxDelim As New Regex("\r|" & delimChar)
        ' Parses one record starting at startPos into a fresh five-slot array of fields, and sets
        ' textLength to the number of characters consumed so the caller can advance. Unquoted
        ' fields end at the delimiter or a CR; quoted fields end at a quote followed by the
        ' delimiter or a CR, with "" inside unescaped to ". Reading "cat<TAB>ネコ<CR><LF>dog…" from
        ' 0 gives ["cat","ネコ","","",""] and textLength 8. Only CR ends a line, so a bare LF stays
        ' inside field text.
        Dim rxDoubQuote As New Regex("\" & charQuote)
        ' Used only when a field contained a doubled quote, to turn each "" back into a single ".
        Dim rxDoubleDoubQuote As New Regex("\" & charQuote & "\" & charQuote)
        ' Fields past the fifth are counted in numInLine but dropped, and missing ones stay "", so
        ' short lines yield empty comments rather than errors.
        Dim strsInLine() As String = {"", "", "", "", ""}
        Dim numInLine As Integer = 0    '1行分の配列の添字
        Dim pos As Integer = startPos           ' 処理中の位置
        ' Becomes the end of the consumed text, and textLength is computed from it, so each path
        ' that ends the record sets it.
        Dim nextPos As Integer = pos            '次の読込開始位置を退避する(但しファイルサイズを超えて読もうとした場合は ファイルサイズ+1を格納)
        Dim lastPos As Integer = text.Length - 1  ' 文字列の終端位置
        Dim curMatch As Match

        While pos <= lastPos
            ' Blank lines before the record's first field are consumed into this record, so they
            ' add to textLength instead of producing empty entries; pos < lastPos guards the
            ' two-character look.
            If numInLine = 0 AndAlso pos < lastPos AndAlso text.Substring(pos, 2) = vbCrLf Then
                ' ファイル先頭の改行は無視する: 無限ループを防ぐため
                pos += 2
                nextPos = pos
                Continue While
            End If

            ' A field that does not start with a quote is unquoted, even if quotes appear later in
            ' it; those quotes are kept as text.
            If text.Substring(pos, 1) <> charQuote Then
                ' (2)"""以外
                ' 次の区切り文字を探す: 区切り文字から上記4種の改行文字に変更
                curMatch = rxDelim.Match(text, pos)
                If curMatch.Success Then
                    ' (2-1)区切り文字又は改行文字あり
                    If numInLine <= 4 Then
                        ' The field is the text between pos and the matched delimiter or CR, which
                        ' may be empty; two tabs in a row give "".
                        strsInLine(numInLine) = text.Substring(pos, curMatch.Index - pos)
                        numInLine += 1
                    Else
                        numInLine += 1
                    End If

                    ' 次の読込位置をセット
                    pos = curMatch.Index + 1

                    ' A CR is taken as the start of CRLF: pos skips both characters, so a lone CR
                    ' would also swallow the character after it.
                    If curMatch.Value = vbCr Then
                        ' CRLF の場合
                        pos += 1
                        nextPos = pos
                        Exit While
                    End If
                Else
                    ' (2-2)最後の項目まで この条件は不要?
                    If numInLine <= 4 Then
                        ' No delimiter or CR is left, so the rest of the text becomes the last
                        ' field and the record ends at the end of the text.
                        strsInLine(numInLine) = text.Substring(pos)    'CrLf以降を取得  改行が不要なら　必要化?
                        numInLine += 1
                    Else
                        numInLine += 1
                    End If

                    pos = lastPos + 1
                    nextPos = pos
                    Exit While
                End If
            Else
                ' (3) strart 初期状態
                Dim bStrTerm As Boolean = False      '"""～"""があった? true=yes
                ' Set once an escaped quote is seen, so the unescaping Replace runs only for
                ' fields that need it.
                Dim bDoubleQuote As Boolean = False ' 次の1文字が " である? true=yes
                ' """内の区切記号を探す v.s. """内の""""を探す? :  ←中の[,]を読んでいる?
                curMatch = rxDoubQuote.Match(text, pos + 1)
                While True
                    If curMatch.Success Then

                        nextPos = curMatch.Index

                        If nextPos <> lastPos Then
                            ' A quote followed by any other character matches no Case, so the
                            ' field goes on and the next quote is searched; "5" inch" followed by
                            ' a tab gives the field 5" inch.
                            Select Case text.Substring(nextPos + 1, 1)
                                Case charQuote
                                    ' case 3-1: 2つめの至近距離の " はエスケープされているので、一旦無視して先へ進む
                                    bDoubleQuote = True
                                    ' Skips the second quote of the pair so the next search starts
                                    ' past it; "x""y" followed by a tab yields x"y after the
                                    ' Replace.
                                    nextPos += 1
                                Case delimChar
                                    ' case 3-2: 区切り文字を見つけたら終端
                                    If numInLine <= 4 Then
                                        ' The field content lies between the opening quote at pos
                                        ' and the closing quote at nextPos.
                                        strsInLine(numInLine) = text.Substring(pos + 1, nextPos - pos - 1)
                                        If bDoubleQuote Then strsInLine(numInLine) = rxDoubleDoubQuote.Replace(
                                        strsInLine(numInLine), charQuote)
                                        numInLine += 1
                                    Else
                                        numInLine += 1
                                    End If
                                    ' 次の読込位置をセット(qで始まったら、跳ぶ)
                                    pos = nextPos + 2

                                    ' pos has moved past the closing quote and the delimiter, so
                                    ' the outer loop reads the next field; the record is not
                                    ' finished yet.
                                    bStrTerm = False
                                    Exit While
                                Case vbCr
                                    ' case 3-3: 改行を見つけたら終端... """があっても終端
                                    If numInLine <= 4 Then
                                        strsInLine(numInLine) = text.Substring(pos + 1, nextPos - pos - 1)
                                        If bDoubleQuote Then strsInLine(numInLine) = rxDoubleDoubQuote.Replace(
                                        strsInLine(numInLine), charQuote)
                                        numInLine += 1
                                    Else
                                        numInLine += 1
                                    End If
                                    ' 次の読込位置をセット(qで始まったら、跳ぶ)
                                    ' "と改行の間にスペース (半角?全角?スペースはトリムすべき?) ,,,, 不要?
                                    nextPos += 3
                                    ' nextPos has moved past the closing quote, CR and LF, so
                                    ' textLength covers the line break and the next call starts on
                                    ' the following line.
                                    bStrTerm = True
                            End Select
                        Else
                            ' 最後の項目の終端がqでおしまい
                            If numInLine <= 4 Then
                                strsInLine(numInLine) = text.Substring(pos + 1, nextPos - pos - 1)
                                If bDoubleQuote Then strsInLine(numInLine) = rxDoubleDoubQuote.Replace(
                                strsInLine(numInLine), charQuote)
                                numInLine += 1
                            End If

                            ' The quote is the last character of the text, so the record ends just
                            ' after it.
                            nextPos += 1
                            bStrTerm = True
                        End If
                    Else
                        If numInLine <= 4 Then
                            ' With no closing quote, everything after the opening quote up to the
                            ' end of the text becomes the field.
                            strsInLine(numInLine) = text.Substring(pos + 1)    'CrLf以降を取得  改行が不要なら　必要化?
                            If bDoubleQuote Then strsInLine(numInLine) = rxDoubleDoubQuote.Replace(
                            strsInLine(numInLine), charQuote)
                            numInLine += 1
                        End If
                        nextPos = lastPos + 1
                        bStrTerm = True
                    End If
                    If bStrTerm Then Exit While
                    ' Continues the search after an escaped pair, or after a quote followed by
                    ' ordinary text.
                    curMatch = rxDoubQuote.Match(text, nextPos + 1)
                    nextPos = curMatch.Index
                End While

                If bStrTerm Then Exit While
            End If
        End While

        ' For the text "a,b",c followed by CRLF, read from 0 with a comma delimiter, the quoted
        ' field closes at index 4 and the unquoted "c" ends at the CR at index 7. nextPos becomes
        ' 9, so textLength is 9.
        textLength = nextPos - startPos

        Return strsInLine
    End Function

    ''' <summary>
    ''' Scans all loaded entries with isHit, collecting hit indices and rates in two parallel
    ''' arrays, and optionally sorts them by rate. It then hands each hit to the UI thread through
    ''' ReportProgress, where outOneEntry writes it; output stops at maxFind or on cancellation.
    ''' </summary>
    Private Sub bgWorkerFindTerms_DoWork(sender As Object, e As DoWorkEventArgs) Handles bgWorkerFindTerms.DoWork
        Dim worker As BackgroundWorker = CType(sender, BackgroundWorker)
        ' btnStop_Click matches this exact string to pick the worker to cancel.
        curBgWorker = "用語検索"

        maxFind = nudMaxFound.Value

        Dim result As New WorkerOutFindTerms
        Dim foundNum As Integer = 0
        ' One slot per entry plus one, so even a scan where every entry hits fits; only the first
        ' foundNum slots are meaningful.
        Dim arrayHitNum(0 To numTermEntry) As Integer   '一致する語句の格納されたarrayTerms上の添字
        Dim arrayMatchRate(0 To numTermEntry) As Single    '一致する割合
        Dim matchRate As Single = 0

        ' Cancellation is not checked during this scan; it takes effect only in the output loop
        ' below.
        For i As Integer = 0 To numTermEntry - 1
            If isHit(arrayTerms(i), matchRate) Then
                foundNum += 1
                arrayHitNum(foundNum - 1) = i
                arrayMatchRate(foundNum - 1) = matchRate
            End If
        Next

        ' 一致率でソート
        If bSortMatchRate Then
            ' Trimming to foundNum keeps unused zero-rate slots out of the sort; with no hits the
            ' arrays become empty and the loops below do nothing.
            ReDim Preserve arrayHitNum(0 To foundNum - 1)
            ReDim Preserve arrayMatchRate(0 To foundNum - 1)
            Dim irc As New NumReverseComparer
            ' The comparer sorts the rate keys descending and moves the hit indices with them:
            ' rates [0.5, 1, 0.25] with indices [3, 7, 9] become [1, 0.5, 0.25] and [7, 3, 9].
            Array.Sort(arrayMatchRate, arrayHitNum, irc)
            If arrayHitNum Is Nothing Then
                MsgBox("配列のソートで不具合が発生しました。", MsgBoxStyle.Exclamation, APP_NAME)
                e.Cancel = True
                setMainGuiEnabled()
                Exit Sub
            End If
        End If

        ' arrayHitNum に保存した順に出力
        For i As Integer = 0 To foundNum - 1
            ' The limit is checked before each report, so with maxFind 500 hits 0 to 499 are
            ' output and foundNum is reported as 500 even when more entries matched; this ends as
            ' a normal completion, not a cancellation.
            If i >= maxFind Then
                result.strResult = "最大検索数に到達"
                result.foundNum = i
                e.Result = result
                Exit Sub
            Else
                ' Setting e.Cancel makes the completion handler see Cancelled, and in that case it
                ' does not read e.Result.
                If bgWorkerFindTerms.CancellationPending Then
                    ' キャンセルされた場合の終了処理
                    ' (1)処理がキャンセルされた
                    result.strResult = "途中キャンセル"
                    result.foundNum = i
                    e.Result = result
                    e.Cancel = True
                    Exit Sub
                End If
            End If
            ' The hit's position, counted from 1, travels as the progress value and the TermEntry
            ' as user state; ProgressChanged shows the count and writes the entry.
            bgWorkerFindTerms.ReportProgress(i + 1, arrayTerms(arrayHitNum(i)))
            If i Mod numOutPause = 1 Then Thread.Sleep(1)   'これがないと中止ボタンが効かない場合がある?
        Next

        result.strResult = "完全検索"
        result.foundNum = foundNum
        e.Result = result
    End Sub

    ''' <summary>
    ''' Runs on the UI thread, and it is the one place where search output is written into rtBox1.
    ''' </summary>
    Private Sub bgWorkerFindTerms_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) _
        Handles bgWorkerFindTerms.ProgressChanged
        Dim foundNum As Integer = e.ProgressPercentage
        lblStatus.Text = "検索中: " & foundNum.ToString("#,0")
        Dim cterm As TermEntry = CType(e.UserState, TermEntry)
        outOneEntry(cterm)
    End Sub

    ''' <summary>
    ''' Runs on the UI thread after DoWork returns. It appends a closing line at the caret, scrolls
    ''' back to the top, shows the box that btnFind_Click hid and re-enables the controls.
    ''' </summary>
    Private Sub bgWorkerFindTerms_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) _
        Handles bgWorkerFindTerms.RunWorkerCompleted

        curBgWorker = ""

        ' RunWorkerCompletedEventArgs.Result raises an exception when Cancelled is True, so the
        ' cancelled branch shows only fixed text.
        If e.Cancelled = True Then
            ' キャンセルされた場合の終了処理
            ' (1)処理がキャンセルされた
            lblStatus.Text = "検索がキャンセルされました"
            rtBox1.SelectedText = vbCrLf & "===== (途中でキャンセルされました)"
            rtBox1.SelectionStart = 0
            rtBox1.Visible = True
            setMainGuiEnabled()
        Else
            ' (2)処理が正常に終了した
            Dim result As WorkerOutFindTerms = e.Result
            Dim searchResult As String = result.strResult

            endTime = Now
            procTime = endTime - startTime
            Dim strHH As String = procTime.ToString("hh")
            Dim strmm As String = procTime.ToString("mm")
            Dim strss As String = procTime.ToString("ss")
            Dim strfff As String = procTime.ToString("fff")
            ' Rebuilds the elapsed seconds from the hour, minute, second and millisecond parts,
            ' leaving out whole days; 0:01:02.345 gives 62.345 and is shown as "62.345 秒".
            Dim fSecond As Single = CType(Val(strHH) * 3600 + Val(strmm) * 60 + Val(strss) + Val(strfff) / 1000, Single)
            Dim strTime As String = fSecond.ToString("0.### 秒")

            Dim strFoundNum As String = result.foundNum.ToString("#,0")
            lblStatus.Text = "【" & curDicSetName & "】 (" & searchResult & ") 見つかった数: " & strFoundNum & "  所要時間: " & strTime
            rtBox1.SelectedText = vbCrLf & "===== (" & searchResult & ") 見つかった数: " & strFoundNum & "  所要時間: " & strTime
            rtBox1.SelectionStart = 0
            rtBox1.Visible = True
            setMainGuiEnabled()

        End If
    End Sub

    ''' <summary>
    ''' Reads every dictionary of the named set into arrayTerms, starting at index 0. For each path
    ''' it checks that the file exists, reads its bytes to pick an encoding, chooses the delimiter
    ''' from the extension, and parses records until the end of the text. Files that fail are listed
    ''' in the result and skipped.
    ''' </summary>
    Private Sub bgWorkerReadDic_DoWork(sender As Object, e As DoWorkEventArgs) Handles bgWorkerReadDic.DoWork

        curBgWorker = "辞書読み込み"

        Dim result As New WorkerOutReadDic

        Dim dsName As String = CType(e.Argument, String)
        ' Stored immediately, so the name is current even when the load fails; the completion
        ' handler clears it on failure or cancellation.
        curDicSetName = dsName
        Dim fnList As String = getDicFilesToStr(dsName)
        curDicFiles = fnList
        ' "\error\" is the value getDicFilesToStr returns after a read error, which it has already
        ' reported to the user.
        If fnList = "\error\" Then
            result.errMsg.Add("辞書セットファイル " & dsName & " の読み取りでエラーが発生しました。辞書を読み取れません。")
            result.termNum = -1
            e.Result = result
            Exit Sub
        ElseIf fnList = "" Then
            result.errMsg.Add("辞書セット 【" & dsName & "】 の内容が空です。")
            result.termNum = -2
            e.Result = result
            Exit Sub
        End If

        ' The set file is read as one tab-separated list of full paths; a line break left after
        ' the last path stays part of that path, so that file would be reported as missing.
        Dim dicFiles() As String = fnList.Split(vbTab)

        ' Index of the last stored entry, so -1 means none yet; the count returned is termNum + 1.
        Dim termNum As Integer = -1
        Dim i As Integer = 0
        Dim dicNum As Integer = 0
        Dim errMsgs As New List(Of String)

        For i = 0 To dicFiles.Length - 1
            Dim strFilePath As String = dicFiles(i)

            If Not System.IO.File.Exists(strFilePath) Then
                errMsgs.Add("◇ 辞書ファイル " & strFilePath & " が存在しません。")
                Continue For
            End If

            Dim bytes() As Byte
            Try
                bytes = IO.File.ReadAllBytes(strFilePath)
            Catch ex As Exception
                errMsgs.Add("◇ 辞書ファイル " & strFilePath & " のバイト読み取りでエラーが発生しました:" & vbCrLf &
                            ex.Message)
                Continue For
            End Try

            ' Comma applies to .csv and to every extension other than .txt and .tsv, which use
            ' tab.
            Dim delimChar As String = ","
            Select Case Path.GetExtension(strFilePath).ToLower
                Case ".csv"
                    delimChar = ","
                Case ".txt", ".tsv"
                    delimChar = vbTab
            End Select

            Dim strDicFile As String = ""
            Try
                ' Files detected as Shift JIS are decoded with code page 932; other files go
                ' through ReadAllText's default, which honours a byte-order mark and otherwise
                ' reads UTF-8.
                If IsShiftJis(bytes) Then
                    strDicFile = System.IO.File.ReadAllText(strFilePath,
                                                            System.Text.Encoding.GetEncoding(932))
                Else
                    strDicFile = System.IO.File.ReadAllText(strFilePath)
                End If

            Catch ex As Exception
                errMsgs.Add("◇ 辞書ファイル " & strFilePath & " の読み取りでエラーが発生しました:" & vbCrLf &
                            ex.Message)
                Continue For
            End Try

            ' CSVよりも簡素なファイル
            Dim strPtr As Integer = 0
            Dim strLineLen As Integer = 0
            Dim arrayLine() As String = {"", "", "", "", ""}

            'ファイル名を抽出
            Dim fName As String = Path.GetFileName(strFilePath)

            ' Counts each file that gets this far, including one that holds no records.
            dicNum += 1

            ' Blank lines at the end of the file hold no record, so reading stops before them.
            Dim textEnd As Integer = strDicFile.TrimEnd(vbCr, vbLf).Length
            While strPtr < textEnd
                ' Each call consumes one record and reports its length, which moves strPtr to the
                ' start of the next record.
                arrayLine = ReadOneLineFromDelimitedText(strDicFile, strPtr, strLineLen, delimChar)

                Dim term As New TermEntry
                term.fileName = fName
                term.engText = arrayLine(0)
                term.jpnText = arrayLine(1)
                term.wordNum = calcWordNum(term.engText)
                term.comment1 = arrayLine(2)
                term.comment2 = arrayLine(3)
                term.comment3 = arrayLine(4)

                termNum += 1
                ' When termNum reaches the current capacity, the array grows by MAX_TERM_ENTRY and
                ' keeps its content: the entry with termNum 100,000 raises curMaxTermEntry and the
                ' upper bound to 200,000.
                If termNum > curMaxTermEntry - 1 Then
                    ' メモリが不足して最大語句数を増やす
                    curMaxTermEntry += MAX_TERM_ENTRY
                    ReDim Preserve arrayTerms(0 To curMaxTermEntry)
                End If
                ' Entries always start at index 0, so a new load overwrites the previous set in
                ' place; numTermEntry is updated only on completion.
                arrayTerms(termNum) = term

                strPtr += strLineLen

                ' On every 1000th entry (termNum 999, 1999, …) the worker checks for cancellation
                ' and reports the running count.
                If (termNum + 1) Mod 1000 = 0 Then
                    If bgWorkerReadDic.CancellationPending Then
                        ' キャンセルされた場合の終了処理
                        e.Cancel = True
                        ' Returning with e.Cancel set leaves the result unset, and the completion
                        ' handler resets the counts instead of reading it.
                        Return
                    End If
                    bgWorkerReadDic.ReportProgress(termNum + 1)
                End If
            End While
        Next
        ' termNum + 1 converts the last index back to a count, which is 0 when every file was
        ' empty or missing.
        result.termNum = termNum + 1
        result.dicNum = dicNum
        result.errMsg = errMsgs
        e.Result = result
    End Sub

    Private Sub bgWorkerReadDic_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) _
        Handles bgWorkerReadDic.ProgressChanged
        Dim count As Integer = e.ProgressPercentage
        lblStatus.Text = "読み込み数: " & count.ToString("#,0")
    End Sub

    ''' <summary>
    ''' Runs on the UI thread and commits numTermEntry and numDics only when reading finished, so a
    ''' cancelled or failed load leaves 0 entries and no set name.
    ''' </summary>
    Private Sub bgWorkerReadDic_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) _
        Handles bgWorkerReadDic.RunWorkerCompleted

        curBgWorker = ""
        If e.Cancelled = True Then
            ' キャンセルされた場合の終了処理
            ' (1)処理がキャンセルされた
            numTermEntry = 0
            numDics = 0
            arrayTerms.Initialize()
            curDicSetName = ""
            MsgBox("辞書の読み込みがキャンセルされました。", MsgBoxStyle.Information, APP_NAME)
            setMainGuiEnabled()
            ' curDicSetName was just cleared, so after a cancelled load the title shows empty
            ' brackets.
            Me.Text = APP_NAME & " - Version " & APP_VER & " 【" & curDicSetName & "】"
            lblStatus.Text = "辞書の読み込みが取り消されました"
            Exit Sub
        End If

        Dim result As WorkerOutReadDic = e.Result

        ' -1 and -2 are the worker's set-file failure codes; per-file errors with a usable set
        ' reach the Else branch instead.
        If result.termNum = -1 Or result.termNum = -2 Then
            numTermEntry = 0
            numDics = 0
            MsgBox("辞書セットの読み取りでエラーがありました:" & vbCrLf &
                   convListToCrLf(result.errMsg), MsgBoxStyle.Exclamation, APP_NAME)
            lblStatus.Text = "辞書セット【" & curDicSetName & "】の読み取りでエラーがありました"
            curDicSetName = ""
        Else
            If result.errMsg.Count > 0 Then
                MsgBox("読み取れない辞書ファイルがありました:" & vbCrLf &
                       convListToCrLf(result.errMsg), MsgBoxStyle.Exclamation, APP_NAME)
            End If

            ' LoadDictionaries created pluralInfo before starting the worker, so it is set here;
            ' the number shown adds exclusion words and Convert rules together.
            lblStatus.Text = "【" & curDicSetName & "】 辞書数: " & result.dicNum.ToString &
                         "  項目数: " & result.termNum.ToString("#,0") &
                         "  単複自動変換: " & (pluralInfo.notConvInfo.Count + pluralInfo.convInfo.Count).ToString
            numTermEntry = result.termNum
            numDics = result.dicNum
        End If

        setMainGuiEnabled()
        Me.Text = APP_NAME & " - Version " & APP_VER & " 【" & curDicSetName & "】"
    End Sub

    ''' <summary>
    ''' Returns the set file's full text, "" for an empty file, or "\error\" after showing the read
    ''' error; the reader worker handles all three.
    ''' </summary>
    Public Function getDicFilesToStr(dsName As String) As String
        Dim dsPath As String = strDicSetsPath & dsName & ExtOfDicSet
        Dim strDicSetFile As String = ""

        Try
            strDicSetFile = System.IO.File.ReadAllText(dsPath)
        Catch ex As Exception
            MsgBox("辞書セット 【" & dsPath & "】 の内容の読み込みでエラーが発生しました:" & vbCrLf & ex.Message,
                   MsgBoxStyle.Exclamation, APP_NAME)
            Return "\error\"
        End Try

        Return strDicSetFile
    End Function

    ' 引数の辞書セットのデータを読み込む
    Public Sub LoadDictionaries(dicSetName As String)
        ' An empty name is rejected before the GUI is disabled, so the controls stay usable.
        If dicSetName = "" Then
            MsgBox("辞書セット名が指定されていません。", MsgBoxStyle.Exclamation, APP_NAME)
            Exit Sub
        End If

        ' The controls stay disabled until bgWorkerReadDic_RunWorkerCompleted calls
        ' setMainGuiEnabled.
        setMainGuiDisabled()

        ' The plural file is parsed again on every load, so edits to it take effect with the next
        ' set load.
        pluralInfo = New PluralConvInfo(strPluralPath, APP_NAME)
        ' Only Convert rules count here; a file holding exclusion words alone still turns
        ' conversion off.
        If pluralInfo.convInfo.Count = 0 Then
            bNoConvInfo = True
        Else
            bNoConvInfo = False
        End If

        ' The set name reaches DoWork as e.Argument.
        bgWorkerReadDic.RunWorkerAsync(dicSetName)
    End Sub

    ' バイト列のシフトJISらしさを判定する関数   (start)
    ' バイト列(シフトJIS? それ以外?)を渡すと、シフトJISの可能性により bool を返す

    Public Function IsShiftJis(bytes() As Byte) As Boolean
        ' シフトJISの条件
        ' (1)上位	[81-9F][E0-FC]
        ' (2)下位	[40-7E][80-FC]

        ' バイトコードの全ての組合せに対して以下の3種類のチェックを行い、最もスコアの高い方式と判定する

        ' 内部処理:
        ' 文字コードの先頭部分とそのチェク用正規表現の配列
        '   UnicodeNormal = ^([\x00-\x7F]+|[\xC0-\xDF].|[\xE0-\xEF]..|[\xF0-\xFF]...)+$
        '   SJISNormal = ^([\x00-\x7F]+|[\x81-\x9F\xE0-\xEF][\x40-\x7E\x80-\xFC])+$
        '   SJISExtension = ^([\x00-\x7F]+|[\x81-\x9F\xE0-\xEF][\x40-\x7E\x80-\xFC]|\xF0[\x40-\x7E\x80-\xFC]|[\xF1-\xF9][\x40-\x7E\x80-\xFC]|\xFA[\x40-\x7E\x80-\xA0]|\xF0[\x40-\x7E\x80-\xA0]|\xFC[\x40-\x4B])+$

        Dim byteCount As Integer = bytes.Length

        ' Scores the leading bytes under three encodings by counting bytes that form their
        ' multi-byte patterns; Shift JIS is chosen only when its score is strictly higher than
        ' both the EUC-JP and the UTF-8 score. Pure ASCII scores 0 everywhere and so returns
        ' False.
        Dim firstSet1 As Byte = 0
        Dim secondSet1 As Byte = 0
        Dim countSJISNormal As Integer = 0
        Dim firstSet2 As Byte = 0
        Dim secondSet2 As Byte = 0
        Dim thirdSet2 As Byte = 0
        Dim countEucJp As Integer = 0
        Dim firstSet3 As Byte = 0
        Dim secondSet3 As Byte = 0
        Dim thirdSet3 As Byte = 0
        Dim countUnicodeNormal As Integer = 0

        ' Only the first 4000 bytes are examined, which bounds the cost for large dictionaries.
        If (byteCount > 4000) Then
            byteCount = 4000

        End If

        ' 1)'/^[\x81-\x9F\xE0-\xEF][\x40-\x7E\x80-\xFC]$/'
        For s As Integer = 0 To byteCount - 2
            ' The loop stops at byteCount - 2 so that s + 1 is always valid; arrays of 0 or 1 byte
            ' skip all three loops.
            firstSet1 = bytes(s)
            secondSet1 = bytes(s + 1)

            If ((&H81 <= firstSet1 AndAlso firstSet1 <= &H9F) OrElse (&HE0 <= firstSet1 AndAlso firstSet1 <= &HFC)) Then
                If ((&H40 <= secondSet1 AndAlso secondSet1 <= &H7E) OrElse (&H80 <= secondSet1 AndAlso secondSet1 <= &HFC)) Then
                    countSJISNormal += 2
                    ' Changing s inside the For skips the trail byte, so each pair is counted
                    ' once; the bytes E3 81 82 score 2 here, since E3 81 forms a pair and 82 is
                    ' left alone.
                    s += 1
                End If
            End If
        Next

        ' 2)'/^[\xA1-\xFE][\xA1-\xFE]$|^\x8E[\xA1-\xDF]$|^\x8F[\xA1-\xFE][\xA1-\xFE]$/'  (EUC-JP)
        For s As Integer = 0 To byteCount - 2
            firstSet2 = bytes(s)
            secondSet2 = bytes(s + 1)

            ' A two-byte EUC-JP form adds 2; only when it fails is the three-byte form starting
            ' with 8F tried.
            If (
               (&HA1 <= firstSet2 AndAlso firstSet2 <= &HFE AndAlso &HA1 <= secondSet2 AndAlso secondSet2 <= &HFE) OrElse
               (firstSet2 = &H8E AndAlso &HA1 <= secondSet2 AndAlso secondSet2 <= &HDF)) Then
                ' 2byteコード用
                countEucJp += 2
                s += 1
            ElseIf (s < byteCount - 2) Then
                ' 3byteコード用
                thirdSet2 = bytes(s + 2)
                ' The guard s < byteCount - 2 above ensures that s + 2 exists before the third
                ' byte is read.
                If (firstSet2 = &H8F AndAlso
                    (&HA1 <= secondSet2 AndAlso secondSet2 <= &HFE) AndAlso
                    (&HA1 <= thirdSet2 AndAlso thirdSet2 <= &HFE)) Then
                    countEucJp += 3
                    s += 2
                End If
            End If
        Next

        ' 3)'/^[\xC0-\xDF][\x80-\xBF]$/'
        For s As Integer = 0 To byteCount - 2
            firstSet3 = bytes(s)
            secondSet3 = bytes(s + 1)

            ' UTF-8 two-byte and three-byte forms are scored, four-byte forms are not. For E3 81
            ' 82 the three-byte test adds 3, beating the Shift JIS score of 2, so such a file is
            ' read with the default encoding.
            If (&HC0 <= firstSet3 AndAlso firstSet3 <= &HDF AndAlso &H80 <= secondSet3 AndAlso secondSet3 <= &HBF) Then
                countUnicodeNormal += 2
                s += 1
            ElseIf (s < byteCount - 2) Then
                thirdSet3 = bytes(s + 2)

                If (&HE0 <= firstSet3 AndAlso firstSet3 <= &HEF AndAlso
                &H80 <= secondSet3 AndAlso secondSet3 <= &HBF AndAlso
                &H80 <= thirdSet3 AndAlso thirdSet3 <= &HBF) Then
                    countUnicodeNormal += 3
                    s += 2
                End If
            End If
        Next

        ' Ties return False, so a file with equal scores is read with the default encoding.
        If (countSJISNormal > countEucJp AndAlso countSJISNormal > countUnicodeNormal) Then
            Return True
        Else
            Return False
        End If

    End Function

#End Region
#Region "***** 検索語句処理 *****"

    ' 検索用正規表現を作成する
    Private Function createFindRegex() As Boolean
        ' Fills the shared search fields in one of three ways. Regex mode uses the English text as
        ' one pattern. Word mode normalizes the text into words, makes each a \b(word)\b pattern
        ' and may add plural alternatives; exact mode also adds one pattern joining the words. The
        ' Japanese pattern is built in every mode; any pattern error shows a message and returns
        ' False, and btnFind_Click then aborts.
        rxEngList = New List(Of Regex)
        strEngList = New List(Of String)
        findEng = cbEng.Text
        findJpn = cbJpn.Text

        ' Holds a RegexOptions value: exact case uses None, otherwise IgnoreCase; rxJpn does not
        ' use it.
        Dim regOptions As Integer = 0
        If ckExactCase.Checked Then
            regOptions = RegexOptions.None

        Else
            regOptions = RegexOptions.IgnoreCase

        End If

        If ckUseRegex.Checked Then
            Try
                ' The text is used unchanged, and the same object becomes the only entry of
                ' rxEngList, so outOneEntry highlights its matches.
                rxForRegexSearch = New Regex(findEng, regOptions)
                rxEngList.Add(rxForRegexSearch)
                strEngList.Add(findEng)
            Catch ex As Exception
                MsgBox("検索語句の正規表現「" & findEng & "」に誤りがあります: " & ex.Message,
                       MsgBoxStyle.Exclamation, APP_NAME)
                If findEng <> "" Then
                    cbEng.Text = findEng
                    Clipboard.SetDataObject(findEng, True)
                End If
                Return False
            End Try
        Else
            Dim rxSplit As Regex
            Try
                rxSplit = New Regex(strRegexForWordSplit)
            Catch ex As Exception
                MsgBox("内部エラー: 正規表現「" & strRegexForWordSplit & "」に誤りがあります: " & vbCrLf &
                       ex.Message, MsgBoxStyle.Exclamation, APP_NAME)
                Return False
            End Try

            ' Normalizes the text to single-space-separated words and writes it back, so the
            ' history stores the normalized form: "foo-bar,  baz" → "foo bar baz". With the
            ' default pattern only letters, digits and underscores survive, which keeps regex
            ' metacharacters out of the word patterns built below.
            findEng = rxSplit.Replace(findEng, " ").Trim()
            cbEng.Text = findEng

            ' bJpnCheck must already be set by btnFind_Click; an English text that normalizes to
            ' "" is allowed only when a Japanese pattern is given.
            If findEng = "" And Not bJpnCheck Then
                Clipboard.Clear()
                MsgBox("検索語句を整形したところ、ブランクの文字列になりました。検索を中止します。",
                        MsgBoxStyle.Information, APP_NAME)
                Return False
            End If

            ' Splitting the normalized text on single spaces gives one word per element; an empty
            ' text gives a single empty element.
            Dim wordList() As String = findEng.Split(" ")

            For i As Integer = 0 To wordList.Length - 1
                Dim curWord As String = wordList(i)

                '単複自動変換
                Dim strPlural As String = ""    '単複変換した結果格納用
                If ckPluralAutoConv.Checked Then
                    '単複自動変換用の「単複自動変換」チェックボックスがチェックされている場合
                    Dim converted As String = autoConvPlural(curWord)

                    ' "#" means no conversion; otherwise the word and its converted form become a
                    ' regex alternation. If a rule turns "box" into "boxes", the element becomes
                    ' "box|boxes" and the pattern \b(box|boxes)\b matches either.
                    If converted <> "#" Then
                        ' 単複変換した結果がある場合 (変換テーブル中の単語 -> 変換した単語)
                        strPlural = curWord & "|" & converted
                        ' Only wordList is changed, so the exact-match pattern built below picks
                        ' up the alternation as well.
                        wordList(i) = strPlural 'regexの部分だけ置き換え

                        If strEngList.IndexOf(strPlural) = -1 Then
                            strEngList.Add(strPlural)
                        End If
                    Else
                        ' 単複変換した結果がない場合 (#: 変換テーブル中の単語がなかった, "": 変換テーブルに未登録の単語)
                        If strEngList.IndexOf(curWord) = -1 Then
                            strEngList.Add(curWord)
                        End If
                    End If
                End If

                Try
                    ' The \b anchors make each word match whole words only, so "cat" does not
                    ' match inside "category".
                    Dim rx = New Regex("\b(" & wordList(i) & ")\b", regOptions)
                    If rxEngList.IndexOf(rx) = -1 Then
                        rxEngList.Add(rx)
                    End If
                Catch ex As Exception
                    MsgBox("内部エラー: 検索語句から生成した正規表現「\b(" & wordList(i) & ")\b」に誤りがあります:" & vbCrLf &
                           ex.Message, MsgBoxStyle.Exclamation, APP_NAME)
                    Return False
                End Try

            Next

            If ckExactMatch.Checked Then
                ' "xxx" & strExactMatchConnect & "yyy" ... のパターン作成
                Dim strRegex As String = "" '完全一致用
                ' With the default connector, "new york" becomes \b(new)\b[\.\-\/\'_ ]+\b(york)\b,
                ' which matches "New-York" and "new york" but not "newyork".
                If wordList.Length > 0 Then
                    strRegex = "\b(" & wordList(0) & ")\b"

                    For i As Integer = 1 To wordList.Length - 1
                        strRegex = strRegex & strExactMatchConnect & "\b(" & wordList(i) & ")\b"
                    Next
                    Try
                        rxEngExact = New Regex(strRegex, regOptions)
                    Catch ex As Exception
                        MsgBox("完全一致用の正規表現「" & strRegex & "」に誤りがあります: " & vbCrLf &
                               ex.Message, MsgBoxStyle.Exclamation, APP_NAME)
                        Return False
                    End Try
                End If

            End If
        End If

        ' An empty findJpn gives an empty pattern that matches everywhere; isHit and outOneEntry
        ' consult rxJpn only when bJpnCheck is True.
        Try
            rxJpn = New Regex(findJpn)
        Catch ex As Exception
            MsgBox("日本語用の正規表現「" & findJpn & "」に誤りがあります: " & vbCrLf &
                   ex.Message, MsgBoxStyle.Exclamation, APP_NAME)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Returns "#" when no conversion applies, "" for an empty word, or the converted form;
    ''' createFindRegex treats any value other than "#" as a form to add. A single letter converts
    ''' only when it is a lower-case "a", which becomes "an".
    ''' </summary>
    Public Function autoConvPlural(word As String) As String
        If bNoConvInfo Then
            '単複自動変換情報ファイルが無い場合
            Return "#"
        End If
        ' 空文字
        If word = "" Then Return ""

        Dim strPlural As String = ""
        ' 1文字の場合   a -> an  以外は "#"
        If word.Length = 1 Then
            If word = "a" Then
                Return "an"
            Else
                Return "#"
            End If
        End If
        ' Excluded words are stored lower-cased, so the lookup ignores case: "News" is found as
        ' "news".
        If pluralInfo.notConvInfo.Contains(word.ToLower) Then
            ' 単複自動変換情報ファイルの NotConvert セクションに書かれていればスルー
            Return "#"
        Else
            strPlural = "#"
            ' Rules are tried in file order and the first whose pattern matches decides. Its
            ' replacement is returned, or "#" if the replacement leaves the word unchanged, and
            ' later rules are not tried.
            For Each cdata In pluralInfo.convInfo
                If cdata.rxFrom.Match(word).Success Then
                    strPlural = cdata.rxFrom.Replace(word, cdata.strTo)
                    If strPlural <> word Then
                        Return strPlural
                    Else
                        ' 検索語句自身になってしまった場合は #
                        strPlural = "#"
                        Exit For
                    End If
                End If
            Next
        End If

        Return strPlural
    End Function

    ''' <summary>
    ''' Tests one entry against the shared search fields and sets matchRate to the share of the
    ''' entry that the search covers. That share is measured in Japanese characters for a
    ''' Japanese-only "contains" search, in English characters in regex mode, and in English words
    ''' in word and exact modes. In every mode except the Japanese-only one, isJpnHit applies the
    ''' Japanese condition last.
    ''' </summary>
    Private Function isHit(ByRef term As TermEntry, ByRef matchRate As Single) As Boolean
        'ヒットした場合は Trueを返し、引数の matchRate に一致率(0.000～1.000)をセットする         
        ' 最後に日本語の検索を実施し、ヒットしていたら True を返す
        ' ヒットしていなければ False を返す

        Dim collect As MatchCollection
        ' An empty English text only gets this far together with a Japanese pattern, because
        ' btnFind_Click and createFindRegex reject the other cases.
        If findEng = "" Then
            If bJpnCheck And bJpnContains Then
                '日本語で「含む」指定をしている場合
                collect = rxJpn.Matches(term.jpnText)
                If collect.Count = 0 Then
                    Return False
                Else
                    ' The pattern 猫 against 猫と子猫 matches twice, one character each, out of four
                    ' characters, so matchRate is 0.5.
                    Dim matchedLen As Integer = 0
                    For Each m As Match In collect
                        matchedLen += m.Length
                    Next
                    ' 日本語のマッチしたアクティブエントリの長さ / 日本語の長さ
                    If term.jpnText <> "" Then
                        matchRate = matchedLen / term.jpnText.Length
                    Else
                        matchRate = 0
                    End If

                    Return True
                End If
            Else
                ' In "does not contain" mode there is no match to measure, so every hit gets rate
                ' 1.
                matchRate = 1
                Return isJpnHit(term)

            End If
        Else
            ' The count filter applies before any pattern is tried, comparing the stored wordNum
            ' with the number box.
            If ckSpecifyWordNum.Checked Then
                ' 単語数を指定している場合
                If term.wordNum <> nudWordNum.Value Then
                    ' 単語数が異なる場合は false
                    Return False
                End If
            End If

            If ckUseRegex.Checked Then
                ' 正規表現をそのまま使う場合
                If rxForRegexSearch.IsMatch(term.engText) Then
                    Dim matchedLen As Integer = 0
                    collect = rxForRegexSearch.Matches(term.engText)
                    For Each m As Match In collect
                        matchedLen += m.Length
                    Next

                    ' 英語のマッチしたアクティブエントリの長さ / 英語の長さ
                    If term.engText.Length > 0 Then
                        ' The pattern "cat" against "cat category" matches twice, covering 6 of 12
                        ' characters, so matchRate is 0.5.
                        matchRate = matchedLen / term.engText.Length
                    Else
                        matchRate = 0
                    End If
                    Return isJpnHit(term)
                Else
                    Return False
                End If
            Else
                ' Regex でない場合 または 完全一致の場合
                If ckExactMatch.Checked Then
                    ' 完全一致の場合: 以下のパターンを正規表現として使う
                    ' .\-/_スペース
                    ' [\.\-\/\_ ]+

                    If rxEngExact.IsMatch(term.engText) Then
                        ' 一致した個数
                        Dim matchedWordNum As Integer = 0 'マッチした語数

                        Dim collEngExact As MatchCollection = rxEngExact.Matches(term.engText)
                        ' 0.2.8 一致した個所に含まれる単語数と　一致した個所の数をかける
                        Dim matchedStr As String = term.engText.Substring(collEngExact.Item(0).Index, collEngExact.Item(0).Length)
                        ' Multiplies the words in the first match by the number of matches: "new
                        ' york" against "New York, New York" (4 words) gives 2 × 2 / 4 = 1.
                        matchedWordNum = calcWordNum(matchedStr) * collEngExact.Count

                        ' 完全一致の条件にマッチした語句 の単語数 / 英語の単語数
                        If term.wordNum > 0 Then
                            matchRate = matchedWordNum / term.wordNum
                        Else
                            matchRate = 0
                        End If

                        Return isJpnHit(term)
                    Else
                        Return False
                    End If

                Else
                    ' それ以外の場合
                    For Each rx As Regex In rxEngList
                        ' Every word pattern must match, so the search words act as an AND.
                        If Not rx.IsMatch(term.engText) Then Return False
                    Next
                    'rxEngList の中に rxForSearch が見つからなかったらが false => 要件に合致する語句がない

                    '見つかった場合
                    Dim matchedWordNum As Integer = 0    'マッチした語数
                    Dim collectEng As MatchCollection
                    For Each rx As Regex In rxEngList
                        collectEng = rx.Matches(term.engText)
                        matchedWordNum += collectEng.Count
                    Next
                    ' 入力文字列を一とした一致率
                    If term.wordNum > 0 Then
                        ' Counts every match of every word pattern: "cat dog" against "cat and
                        ' dog" (3 words) gives 2 / 3 ≈ 0.667. Repeating a search word repeats its
                        ' count, so the rate can exceed 1.
                        matchRate = matchedWordNum / term.wordNum
                    Else
                        matchRate = 0
                    End If

                    Return isJpnHit(term)
                End If
            End If

        End If
    End Function

    ''' <summary>
    ''' Without a Japanese pattern every entry passes. In "contains" mode an entry passes when rxJpn
    ''' matches its Japanese, and in "does not contain" mode when it does not; the pattern 猫 with
    ''' the text 子猫 passes only in "contains" mode.
    ''' </summary>
    Private Function isJpnHit(ByRef term As TermEntry) As Boolean
        ' 英語のヒットした/しないにかかわらず、日本語を検索する
        ' 条件を満たした場合 true,  満たさない場合 false を返す
        If Not bJpnCheck Then
            '日本語チェックをしていない場合
            Return True
        ElseIf rxJpn.IsMatch(term.jpnText) Then
            '日本語チェックしていて、 「含む」場合
            If bJpnContains Then
                Return True
            Else
                Return False
            End If
        Else
            If bJpnContains Then
                Return False
            Else
                Return True
            End If
        End If
    End Function

#End Region
#Region "***** rtbox1への出力処理 *****"
    ''' <summary>
    ''' Writes the search summary at the caret of the freshly cleared box. Each SelectedText
    ''' insertion takes the SelectionColor set before it, so a colour change must come before the
    ''' text it applies to.
    ''' </summary>
    Private Sub outInfoHeader()
        rtBox1.SelectedText = "TermBrowser Version " & APP_VER & vbCrLf
        rtBox1.SelectedText = "辞書セット: " & curDicSetName & "  (辞書数: " & numDics.ToString("#,0") &
                              "  項目数: " & numTermEntry.ToString("#,0") & "  単複自動変換: " &
                              (pluralInfo.notConvInfo.Count + pluralInfo.convInfo.Count).ToString &
                                ")" & vbCrLf
        ' Lists the set's dictionary paths one per line.
        rtBox1.SelectedText = curDicFiles.Replace(vbTab, vbCrLf) & vbCrLf
        rtBox1.SelectedText = "検索語句: "
        rtBox1.SelectionColor = colRed
        rtBox1.SelectedText = EscapeBlank(findEng)

        ' Shows the words and word|plural pairs actually searched, as collected in strEngList.
        If ckPluralAutoConv.Checked Then
            rtBox1.SelectionColor = colBlack
            rtBox1.SelectedText = " [ "
            For Each strEng As String In strEngList
                rtBox1.SelectionColor = colRed
                rtBox1.SelectedText = strEng & " "
            Next
            rtBox1.SelectionColor = colBlack
            rtBox1.SelectedText = "]" & vbCrLf
        Else
            rtBox1.SelectionColor = colBlack
            rtBox1.SelectedText = vbCrLf
        End If

        rtBox1.SelectedText = "日本語: "
        If bJpnCheck Then
            rtBox1.SelectionColor = colBlue
            rtBox1.SelectedText = findJpn
            rtBox1.SelectionColor = colBlack
            rtBox1.SelectedText = "（" & lblJpnContains.Text & "）" & vbCrLf
        Else
            rtBox1.SelectedText = "（なし）" & vbCrLf
        End If

        rtBox1.SelectedText = "  正規表現検索: " & convCheckboxToOnOff(ckUseRegex)
        rtBox1.SelectedText = "  大小文字の区別あり: " & convCheckboxToOnOff(ckExactCase) & vbCrLf
        rtBox1.SelectedText = "  単複自動変換: " & convCheckboxToOnOff(ckPluralAutoConv)
        rtBox1.SelectedText = "  完全一致のみ: " & convCheckboxToOnOff(ckExactMatch)
        rtBox1.SelectedText = "  単語数を指定: " & convCheckboxToOnOff(ckSpecifyWordNum) & " [" & nudWordNum.Value.ToString & "]" & vbCrLf
        rtBox1.SelectedText = vbCrLf
    End Sub

    ''' <summary>
    ''' Appends one hit at the end of rtBox1 and then goes back to colour the matches. It records
    ''' where the English line starts, selects each match range to paint it red and returns the
    ''' caret to the end. The Japanese is appended with its matches in bold blue, then the comments
    ''' in gray. The method relies on the caret being at the end of the text when it is called.
    ''' </summary>
    Private Sub outOneEntry(ByRef term As TermEntry)
        Dim engStartPos As Integer = 0
        Dim jpnStartPos As Integer = 0
        Dim jpnEndPos As Integer = 0

        rtBox1.SelectionColor = colBlack
        rtBox1.SelectionBackColor = colYellow
        rtBox1.SelectedText = "=== " & term.fileName & " ===" & vbCrLf
        ' Match indexes within term.engText are offsets from this position, because the English
        ' line is appended right here.
        engStartPos = rtBox1.TextLength
        ' 英語の出力
        rtBox1.SelectionBackColor = colWhite
        rtBox1.SelectedText = term.engText & vbCrLf
        ' Temporarily marks the end of the English line, so the caret can return there after
        ' painting.
        jpnEndPos = rtBox1.TextLength

        Dim collMatch As MatchCollection

        For Each rx As Regex In rxEngList
            collMatch = rx.Matches(term.engText)

            For Each m As Match In collMatch
                ' Selecting a range and setting SelectionColor recolours existing text rather than
                ' inserting any.
                rtBox1.SelectionStart = engStartPos + m.Index
                rtBox1.SelectionLength = m.Length
                rtBox1.SelectionColor = colRed
            Next
        Next
        ' Collapsing the selection at the end restores insertion there, with black as the colour
        ' for what follows.
        rtBox1.SelectionStart = jpnEndPos
        rtBox1.SelectionLength = 0
        rtBox1.SelectionColor = colBlack

        ' 日本語の出力
        jpnStartPos = rtBox1.TextLength
        If term.jpnText <> "" Then
            rtBox1.SelectedText = term.jpnText
        End If
        jpnEndPos = rtBox1.TextLength

        If bJpnCheck Then
            Dim collMatchJpn As MatchCollection = rxJpn.Matches(term.jpnText)
            For Each m As Match In collMatchJpn
                rtBox1.SelectionStart = jpnStartPos + m.Index
                rtBox1.SelectionLength = m.Length
                rtBox1.SelectionColor = colBlue
                ' Bold is applied to the current selection font, keeping its family and size.
                rtBox1.SelectionFont = New Font(rtBox1.SelectionFont, FontStyle.Bold)
            Next
        End If

        rtBox1.SelectionStart = jpnEndPos
        rtBox1.SelectionLength = 0
        ' Without switching back to Regular, text appended afterwards would continue in bold.
        rtBox1.SelectionFont = New Font(rtBox1.SelectionFont, FontStyle.Regular)

        ' コメント部の出力
        If term.comment1 <> "" Or term.comment2 <> "" Or term.comment3 <> "" Then
            rtBox1.SelectionColor = colGray
            Dim str As String = ""
            str = " {" & term.comment1 & " | " & term.comment2 & " | " & term.comment3 & "}"
            ' Removes trailing empty comments: "x","","" gives " {x}" and "x","y","" gives " {x |
            ' y}", while an empty middle comment stays, as in " {x |  | z}".
            str = str.Replace(" |  | }", "}")
            str = str.Replace(" | }", "}")
            rtBox1.SelectedText = str & vbCrLf
        Else
            ' Without comments, only a line break follows the Japanese text.
            rtBox1.SelectionStart = jpnEndPos
            rtBox1.SelectedText = vbCrLf
        End If

        ' Leaves the caret at the end with black selected, which is the state the next outOneEntry
        ' call starts from.
        jpnEndPos = rtBox1.TextLength
        rtBox1.SelectionStart = jpnEndPos
        rtBox1.SelectionLength = 0
        rtBox1.SelectionColor = colBlack
    End Sub
#End Region
#Region "***** その他の処理 *****"

    ''' <summary>
    ''' Returns a single space for "" and the text itself otherwise; used for the English term in
    ''' the header.
    ''' </summary>
    Public Function EscapeBlank(text As String) As String
        If text = "" Then
            Return " "
        Else
            Return text
        End If
    End Function

    ''' <summary>
    ''' Joins all items with tabs for the ini history keys, the format Form1_Load splits back; an
    ''' item containing a tab would come back as two items.
    ''' </summary>
    Public Function convTsComboToString(ByRef combo As ToolStripComboBox) As String
        Dim str As String = ""
        For i As Integer = 0 To combo.Items.Count - 1
            If i = 0 Then
                str = combo.Items(i)
            Else
                str &= vbTab & combo.Items(i)
            End If
        Next
        Return str

    End Function

    ''' <summary>
    ''' The same tab join for a standard ComboBox.
    ''' </summary>
    Public Function convComboToString(ByRef combo As ComboBox) As String
        Dim str As String = ""
        For i As Integer = 0 To combo.Items.Count - 1
            If i = 0 Then
                str = combo.Items(i)
            Else
                str &= vbTab & combo.Items(i)
            End If
        Next
        Return str
    End Function

    ''' <summary>
    ''' Supplies the text for the option lines of the result header.
    ''' </summary>
    Public Function convCheckboxToOnOff(cbox As CheckBox) As String
        If cbox.Checked Then
            Return "ON"
        Else
            Return "off"
        End If
    End Function

    Public Function convBooleanToStr(bool As Boolean) As String
        If bool Then
            Return "true"
        Else
            Return "false"
        End If
    End Function

    ' 辞書セットを読み込んでいるときは、他の操作をさせない
    Private Sub setMainGuiDisabled()
        ' Only the stop button stays usable while a worker runs.
        btnStop.Enabled = True
        cbEng.Enabled = False
        cbJpn.Enabled = False
        btnFind.Enabled = False
        btnFind2.Enabled = False
        SplitButtonMenu.Enabled = False
        ckExactCase.Enabled = False
        ckExactMatch.Enabled = False
        ckPluralAutoConv.Enabled = False
        ckSpecifyWordNum.Enabled = False
        ckUseRegex.Enabled = False
        nudWordNum.Enabled = False
        nudMaxFound.Enabled = False
        rbGetToEng.Enabled = False
        rbGetToJpn.Enabled = False
        ckGetFromClipboard.Enabled = False
    End Sub

    ''' <summary>
    ''' Re-enables every control and then reapplies the checkbox exclusion rules, so with regex
    ''' search checked, plural conversion and exact match come back disabled.
    ''' </summary>
    Private Sub setMainGuiEnabled()
        btnStop.Enabled = False
        cbEng.Enabled = True
        cbJpn.Enabled = True
        btnFind.Enabled = True
        btnFind2.Enabled = True
        SplitButtonMenu.Enabled = True
        ckExactCase.Enabled = True
        ckExactMatch.Enabled = True
        ckPluralAutoConv.Enabled = True
        ckSpecifyWordNum.Enabled = True
        ckUseRegex.Enabled = True
        nudWordNum.Enabled = True
        nudMaxFound.Enabled = True
        rbGetToEng.Enabled = True
        rbGetToJpn.Enabled = True
        ckGetFromClipboard.Enabled = True

        ' Order matters: setCheckboxStatus1 sets plural and exact match from the regex box first,
        ' then setCheckboxStatus2 and 3 disable the regex box if either of those is checked.
        Call setCheckboxStatus1()
        Call setCheckboxStatus2()
        Call setCheckboxStatus3()
    End Sub
#End Region
#Region "***** イベントハンドラの処理 *****"
    ''' <summary>
    ''' Validates the input, prepares the shared search state, writes the header and starts
    ''' bgWorkerFindTerms; every early exit re-enables the GUI and clears bSkipChangeWordNum. The
    ''' regex fields must be built before RunWorkerAsync, because the worker reads them directly.
    ''' </summary>
    Private Sub btnFind_Click(sender As Object, e As EventArgs) Handles btnFind.Click
        ' setTsComboHistory below changes the combo selection, which would otherwise recompute
        ' nudWordNum from the history text.
        bSkipChangeWordNum = True

        startTime = Now

        Dim curFont As Font = New Font(fontName, fontSize)
        rtBox1.Font = curFont

        'テキスト検索用フォームは閉じる
        If FormSearchText IsNot Nothing Then
            FormSearchText.Close()
            FormSearchText.Dispose()
        End If

        ' The GUI is disabled before the checks, so every exit below must call setMainGuiEnabled.
        setMainGuiDisabled()

        findEng = cbEng.Text
        findJpn = cbJpn.Text

        If numTermEntry = 0 Then
            MsgBox("辞書データが読み込まれていません。", MsgBoxStyle.Information, APP_NAME)
            setMainGuiEnabled()
            bSkipChangeWordNum = False
            Exit Sub
        End If

        If cbEng.Text = "" And cbJpn.Text = "" Then
            MsgBox("検索語句が指定されていません。", MsgBoxStyle.Information, APP_NAME)
            setMainGuiEnabled()
            bSkipChangeWordNum = False
            Exit Sub
        End If

        ' bJpnCheck must be set before createFindRegex, which reads it; the label colour shows
        ' whether the Japanese condition is in use.
        If findJpn = "" Then
            bJpnCheck = False
            lblJpnContains.ForeColor = colBlack

        Else
            bJpnCheck = True
            lblJpnContains.ForeColor = colBlue

        End If

        'RichTextBox clear
        rtBox1.Text = ""

        'Regex 作成
        If Not createFindRegex() Then
            setMainGuiEnabled()
            bSkipChangeWordNum = False
            Exit Sub
        End If

        ' Read again because createFindRegex may have replaced the English box text with its
        ' normalized form.
        findEng = cbEng.Text
        If findEng <> "" Then
            ' Each history keeps up to 40 entries.
            setTsComboHistory(cbEng, findEng, 40)
        End If
        findJpn = cbJpn.Text
        If findJpn <> "" Then
            setTsComboHistory(cbJpn, findJpn, 40)
        End If

        ' Puts the normalized search text on the clipboard; when get-from-clipboard copies the
        ' clipboard into the box on the next activation, the same text comes back.
        If ckGetFromClipboard.Checked Then
            If rbGetToEng.Checked Then
                If findEng <> "" Then
                    Clipboard.SetDataObject(findEng, True)
                End If
            ElseIf rbGetToJpn.Checked Then
                If findJpn <> "" Then
                    Clipboard.SetDataObject(findJpn, True)
                End If
            End If
        End If

        ' The box stays hidden while hits stream in, and the completion handler shows it again.
        rtBox1.Visible = False
        outInfoHeader()
        ' RunWorkerAsync returns at once; the worker's completion handler, not this method,
        ' re-enables the GUI.
        bgWorkerFindTerms.RunWorkerAsync()

        ' Cleared right after starting the worker, since this method makes no further selection
        ' changes.
        bSkipChangeWordNum = False
    End Sub

    Private Sub menuSettings_Click(sender As Object, e As EventArgs) Handles menuSettings.Click
        FormSettings.ShowDialog()
    End Sub

    Private Sub menuDicSelect_Click(sender As Object, e As EventArgs) Handles menuDicSelect.Click
        ' After the dialog closes with OK, the set named by the current curDicSetName is loaded;
        ' LoadDictionaries rejects an empty name.
        If FormSelectDictionary.ShowDialog = DialogResult.OK Then
            Call LoadDictionaries(curDicSetName)
        End If
    End Sub

    ''' <summary>
    ''' Runs the same search path as the main button.
    ''' </summary>
    Private Sub btnFind2_Click(sender As Object, e As EventArgs) Handles btnFind2.Click
        btnFind.PerformClick()
    End Sub

    Private Sub ckUseRegex_CheckedChanged(sender As Object, e As EventArgs) Handles ckUseRegex.CheckedChanged
        setCheckboxStatus1()
    End Sub

    ''' <summary>
    ''' Regex search excludes plural conversion and exact match, because createFindRegex and isHit
    ''' ignore both in regex mode.
    ''' </summary>
    Private Sub setCheckboxStatus1()
        If ckUseRegex.Checked Then
            '正規表現を使用がチェックされている場合
            ckPluralAutoConv.Enabled = False
            ckExactMatch.Enabled = False
        Else
            ckPluralAutoConv.Enabled = True
            ckExactMatch.Enabled = True
        End If
    End Sub

    Private Sub ckExactCase_CheckedChanged(sender As Object, e As EventArgs) Handles ckExactCase.CheckedChanged

    End Sub

    Private Sub ckPluralAutoConv_CheckedChanged(sender As Object, e As EventArgs) Handles ckPluralAutoConv.CheckedChanged
        setCheckboxStatus2()
    End Sub

    ''' <summary>
    ''' Plural conversion disables regex search; unchecking it re-enables regex search only if exact
    ''' match is also off, the same rule setCheckboxStatus3 applies from the other side.
    ''' </summary>
    Private Sub setCheckboxStatus2()
        If ckPluralAutoConv.Checked Then
            '単複自動変換がチェックされている場合
            ckUseRegex.Enabled = False
        Else
            If Not ckExactMatch.Checked Then
                ckUseRegex.Enabled = True
            End If
        End If
    End Sub

    Private Sub ckExactMatch_CheckedChanged(sender As Object, e As EventArgs) Handles ckExactMatch.CheckedChanged
        setCheckboxStatus3()
    End Sub

    ''' <summary>
    ''' Mirrors setCheckboxStatus2 for the exact-match box.
    ''' </summary>
    Private Sub setCheckboxStatus3()
        If ckExactMatch.Checked Then
            '完全一致のみがチェックされている場合
            ckUseRegex.Enabled = False
        Else
            If Not ckPluralAutoConv.Checked Then
                ckUseRegex.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checking the box prefills the count with the word count of the current English text, so "new
    ''' york" gives 2; unchecking only disables the number box.
    ''' </summary>
    Private Sub ckSpecifyWordNum_CheckedChanged(sender As Object, e As EventArgs) Handles ckSpecifyWordNum.CheckedChanged
        '英単語数を指定がチェックされた場合は
        '単語数入力欄を変更する
        If ckSpecifyWordNum.Checked Then
            nudWordNum.Enabled = True

            If cbEng.Text <> "" Then
                If Not bSkipChangeWordNum Then
                    nudWordNum.Value = calcWordNum(cbEng.Text)
                End If
            End If
        Else
            nudWordNum.Enabled = False
        End If
    End Sub

    ' 日本語が含まれるレコードを検索するか否か
    Private Sub lblJpnContains_Click(sender As Object, e As EventArgs) Handles lblJpnContains.Click
        ' Only the in-memory flag and the label change here; isHit reads the flag at the next
        ' search.
        If bJpnContains Then
            ' 日本語を含まない
            bJpnContains = False
            lblJpnContains.Text = "含まない"
        Else
            ' 日本語が含む
            bJpnContains = True
            lblJpnContains.Text = "含む"

        End If
    End Sub

    ''' <summary>
    ''' A click on the button part opens the same drop-down as the arrow.
    ''' </summary>
    Private Sub SplitButtonMenu_ButtonClick(sender As Object, e As EventArgs) Handles SplitButtonMenu.ButtonClick
        SplitButtonMenu.ShowDropDown()
    End Sub

    Private Sub btnStop_Click(sender As Object, e As EventArgs) Handles btnStop.Click

        ' Matches the label set by the running DoWork; with no worker running the label is "" and
        ' nothing happens.
        Select Case curBgWorker
            Case "用語検索"
                bgWorkerFindTerms.CancelAsync()

            Case "辞書読み込み"
                bgWorkerReadDic.CancelAsync()

            Case Else

        End Select

    End Sub

    ''' <summary>
    ''' Escape is harmless when nothing runs, since btnStop_Click then finds an empty curBgWorker;
    ''' Enter is marked handled after starting a search.
    ''' </summary>
    Private Sub Form1_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.Escape
                btnStop.PerformClick
            Case Keys.Enter
                btnFind.PerformClick
                e.Handled = True
            Case Keys.F
                If (e.Modifiers And Keys.Control) = Keys.Control Then
                    btnTextSearch.PerformClick
                End If
            Case Else

        End Select
    End Sub

    ''' <summary>
    ''' With get-from-clipboard on, each activation copies the clipboard text into the box chosen by
    ''' the radio buttons.
    ''' </summary>
    Private Sub Form1_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        If ckGetFromClipboard.Checked Then
            If Clipboard.ContainsText Then
                Dim clText As String = Clipboard.GetText
                If clText <> "" Then
                    ' Line breaks and tabs become spaces, keeping the text on one line and free of
                    ' tabs, since history is saved tab-separated; the text is then cut to 1000
                    ' characters.
                    clText = clText.Replace(vbCrLf, " ")
                    clText = clText.Replace(vbTab, " ")
                    If clText.Length > 1000 Then clText = clText.Substring(0, 1000)
                    If rbGetToEng.Checked Then
                        cbEng.Text = clText
                        If ckSpecifyWordNum.Checked Then
                            If Not bSkipChangeWordNum Then
                                nudWordNum.Value = calcWordNum(cbEng.Text)
                            End If
                        End If
                    ElseIf rbGetToJpn.Checked Then
                        cbJpn.Text = clText
                    End If
                End If
                End If
        End If
    End Sub

    ''' <summary>
    ''' Delete removes the selected history item; index 0, the most recent entry, is left alone, and
    ''' so is the case of no selection (-1).
    ''' </summary>
    Private Sub cbEng_KeyDown(sender As Object, e As KeyEventArgs) Handles cbEng.KeyDown
        '検索語句(英語)の選択中の項目をのDelete キー押下でリストから削除する
        If e.KeyCode = Keys.Delete Then
            Dim idx As Integer = cbEng.SelectedIndex
            If idx > 0 Then
                Try
                    cbEng.Items.RemoveAt(idx)
                    e.Handled = True
                Catch ex As Exception
                End Try
            End If
        End If
    End Sub

    Private Sub cbJpn_KeyDown(sender As Object, e As KeyEventArgs) Handles cbJpn.KeyDown
        '検索語句(日本語)の選択中の項目をのDelete キー押下でリストから削除する
        If e.KeyCode = Keys.Delete Then
            Dim idx As Integer = cbJpn.SelectedIndex
            If idx > 0 Then
                Try
                    cbJpn.Items.RemoveAt(idx)
                    e.Handled = True
                Catch ex As Exception
                End Try
            End If
        End If
    End Sub

    Private Sub cbEng_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cbEng.KeyPress
        If e.KeyChar = vbCr Then
            e.Handled = True

        End If

    End Sub

    Private Sub cbJpn_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cbJpn.KeyPress
        If e.KeyChar = vbCr Then
            e.Handled = True

        End If
    End Sub

    ''' <summary>
    ''' Selecting a history item refreshes the word count, except while btnFind_Click is updating
    ''' the history.
    ''' </summary>
    Private Sub cbEng_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbEng.SelectedIndexChanged
        If ckSpecifyWordNum.Checked Then
            If cbEng.Text <> "" Then
                If Not bSkipChangeWordNum Then
                    nudWordNum.Value = calcWordNum(cbEng.Text)
                End If
            End If
        End If

    End Sub

    Private Sub ToolStripMenuコピー_Click(sender As Object, e As EventArgs) Handles ToolStripMenuコピー.Click
        Dim ts As String = rtBox1.SelectedText

        If ts <> "" Then
            Clipboard.SetDataObject(ts, True)
        End If
    End Sub

    ''' <summary>
    ''' Searches again with the selected output text as the English term; an empty selection does
    ''' nothing.
    ''' </summary>
    Private Sub ToolStripMenu再検索_Click(sender As Object, e As EventArgs) Handles ToolStripMenu再検索.Click
        Dim ts As String = rtBox1.SelectedText

        If ts <> "" Then
            cbEng.Text = ts
            btnFind.PerformClick
        End If
    End Sub

    Private Sub ToolStripMenu検索_Click(sender As Object, e As EventArgs) Handles ToolStripMenu検索.Click
        btnTextSearch.PerformClick
    End Sub

    ''' <summary>
    ''' Places the search form 120 pixels below this form's top with its right edge flush with this
    ''' form's, and starts a downward search at once if text is selected.
    ''' </summary>
    Private Sub btnTextSearch_Click(sender As Object, e As EventArgs) Handles btnTextSearch.Click
        '検索用フォームを表示する
        FormSearchText.TopMost = True
        FormSearchText.Show()
        FormSearchText.Top = Me.Top + 120
        FormSearchText.Left = Me.Left + Me.Width - FormSearchText.Width

        If rtBox1.SelectionLength > 0 Then
            FormSearchText.cbSearchString.Text = rtBox1.SelectedText
            FormSearchText.btnSearchDown.PerformClick
        End If
    End Sub

    ''' <summary>
    ''' The help file is expected next to the executable.
    ''' </summary>
    Private Sub menuHelp_Click(sender As Object, e As EventArgs) Handles menuHelp.Click
        Help.ShowHelp(Me, strExePath & "Help_NorreTo.chm")
    End Sub

    ''' <summary>
    ''' Lets the designer place a NumericUpDown in a ToolStrip or StatusStrip by hosting it in a
    ''' ToolStripControlHost.
    ''' </summary>
    <System.Windows.Forms.Design.ToolStripItemDesignerAvailability(System.Windows.Forms.Design.ToolStripItemDesignerAvailability.ToolStrip Or System.Windows.Forms.Design.ToolStripItemDesignerAvailability.StatusStrip)>
    Class ToolStripNumericUpDown 
        Inherits ToolStripControlHost
        Sub New()
            MyBase.New(New NumericUpDown())
        End Sub
    End Class

    ''' <summary>
    ''' The same wrapper for a CheckBox.
    ''' </summary>
    <System.Windows.Forms.Design.ToolStripItemDesignerAvailability(System.Windows.Forms.Design.ToolStripItemDesignerAvailability.ToolStrip Or System.Windows.Forms.Design.ToolStripItemDesignerAvailability.StatusStrip)>
    Class ToolStripCheckBox 
        Inherits ToolStripControlHost
        Sub New()
            MyBase.New(New CheckBox())
        End Sub
    End Class

    ''' <summary>
    ''' Inside Form1 this nested class shadows System.Windows.Forms.ToolStripButton, so an
    ''' unqualified ToolStripButton here means this Button host, which is offered only for a
    ''' StatusStrip.
    ''' </summary>
    <System.Windows.Forms.Design.ToolStripItemDesignerAvailability(System.Windows.Forms.Design.ToolStripItemDesignerAvailability.StatusStrip)>
    Class ToolStripButton 
        Inherits ToolStripControlHost
        ''' <summary>
        ''' Hosts a new Button; where the runtime check below succeeds, the hosted button's Click is
        ''' forwarded to OnClick, which raises this item's own Click.
        ''' </summary>
        Sub New()
            MyBase.New(New Button())
            ' Mono's ToolStripControlHost does not forward the hosted button's Click; .NET Framework does.
            If Type.GetType("Mono.Runtime") IsNot Nothing Then AddHandler Control.Click, Sub(s, e) OnClick(e)
        End Sub
    End Class
#End Region


End Class
