' Shared helper routines for the rest of the program: date building, special-folder lookup through
' shell32, single-instance checks, quicksort of two-dimensional record arrays, reflection copying
' between objects, SQL literal formatting for Oracle, Jet and PostgreSQL, and splitting and
' joining delimited strings. The enums in the constants region feed these routines: CSIDL goes to
' GetSpecialFolderPath, SortOrder and SortType to ArraySort, StringPosition to RidWrapper, and
' ToSQLType to ToSQL. Several routines build on each other. FromKsDateTimeString strips with
' RidWrapper and splits with GetElement, CopyProperties uses GetElement and FindFirst, SetElement
' splits through GetElement before rejoining, and the string cases of ToSQL use IsNothingOrBlank.
' The only shared state is the Mutex field, which IsDoubleStart(idName) replaces on each call. The
' two-dimensional sorts treat the first dimension as columns and the second as rows, and they move
' every column of a row together.
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports System.Threading

Namespace Base
''' <summary>
''' KsForm関数です。
''' </summary>
Friend Class ZenneRen

#Region "DLL宣言"

    ''' <summary>
    ''' The ID list pointer is declared as Integer in all three declarations, so it is carried
    ''' through pidl, SHGetPathFromIDList and CoTaskMemFree as a 32-bit value. A return of 0 is
    ''' taken as success by GetSpecialFolderPath.
    ''' </summary>
    Private Declare Function SHGetSpecialFolderLocation Lib "shell32" (ByVal hwndOwner As Integer, ByVal nFolder As Integer, ByRef pidl As Integer) As Integer
    ''' <summary>
    ''' Writes the file-system path into the caller's pszPath buffer. GetSpecialFolderPath treats a
    ''' nonzero result as True.
    ''' </summary>
    Private Declare Function SHGetPathFromIDList Lib "shell32" (ByVal pidl As Integer, ByVal pszPath As String) As Long
    ''' <summary>
    ''' Frees the ID list that SHGetSpecialFolderLocation allocated. It must run after
    ''' SHGetPathFromIDList has read the list.
    ''' </summary>
    Private Declare Sub CoTaskMemFree Lib "ole32.dll" (ByVal pv As Integer)

#End Region

#Region "定数定義"

    ''' <summary>
    '''  SHGetSpecialFolderLocation関数関数用列挙体
    ''' </summary>
    Friend Enum CSIDL As Integer

        ''' <summary>デスクトップ</summary>
        CSIDL_DESKTOP = 0
        ''' <summary>Microsoft Internet </summary>
        CSIDL_INTERNET = 1
        ''' <summary>スタートメニューの[プログラム]フォルダプログラムのグループ</summary>
        CSIDL_PROGRAMS = 2
        ''' <summary>コントロール パネル </summary>
        CSIDL_CONTROLS = 3
        ''' <summary>プリンターのグループ </summary>
        CSIDL_PRINTERS = 4
        ''' <summary>My Documents</summary>
        CSIDL_PERSONAL = 5
        ''' <summary>お気に入りを保存するフォルダ</summary>
        CSIDL_FAVORITES = 6
        ''' <summary>スタートアップ </summary>
        CSIDL_STARTUP = 7
        ''' <summary>最近使用した項目を保存するフォルダ </summary>
        CSIDL_RECENT = 8
        ''' <summary>[送る]メニューの項目を保存するフォルダ</summary>
        CSIDL_SENDTO = 9
        ''' <summary>名前変更された項目を保存するフォルダ</summary>
        CSIDL_BITBUCKET = 10
        ''' <summary>スタートメニュー</summary>
        CSIDL_STARTMENU = 11
        ''' <summary> デスクトップフォルダを記録しているファイルシステムディレクトリ(プログラム)</summary>
        CSIDL_DESKTOPDIRECTORY = 16
        ''' <summary>マイコンピュータ</summary>
        CSIDL_DRIVES = 17
        ''' <summary>ネットワーク コンピュータ</summary>
        CSIDL_NETWORK = 18
        ''' <summary>ネットワーク用ショートカット</summary>
        CSIDL_NETHOOD = 19
        ''' <summary>フォント用のウィンドウ</summary>
        CSIDL_FONTS = 20
        ''' <summary>テンプレート用ディレクトリ</summary>
        CSIDL_TEMPLATES = 21
        ''' <summary>すべてのユーザに対するスタートメニュー</summary>
        CSIDL_COMMON_STARTMENU = 22
        ''' <summary>すべてのユーザに対する[プログラム]フォルダ。プログラムのグループ</summary>
        CSIDL_COMMON_PROGRAMS = 23
        ''' <summary>すべてのユーザに対するスタートアップ</summary>
        CSIDL_COMMON_STARTUP = 24
        ''' <summary>すべてのユーザに対するデスクトップ (注)コモンデスクトップは Windows NT インストールのシステムとは異なります。Windows NT システムでは、コモンデスクトップは空のフォルダです。作成して自分でフォルダに追加してください。Windows 2000 には空のフォルダがあります。</summary>
        CSIDL_COMMON_DESKTOPDIRECTORY = 25
        ''' <summary>Application Data</summary>
        CSIDL_APPDATA = 26
        ''' <summary>プリンタのリンク</summary>
        CSIDL_PRINTHOOD = 27
        ''' <summary>ローカル設定 (非ローミング) Application Data</summary>
        CSIDL_LOCAL_APPDATA = 28
        ''' <summary>非インターナショナリゼーションユーザの ALT スタートアップフォルダ</summary>
        CSIDL_ALTSTARTUP = 29
        ''' <summary>すべてのインター ナショナリゼーション ユーザの ALT スタートアップフォルダ</summary>
        CSIDL_COMMON_ALTSTARTUP = 30
        ''' <summary>すべてのユーザに対するお気に入り</summary>
        CSIDL_COMMON_FAVORITES = 31
        ''' <summary>インターネットファイルの一時記蔵用フォルダ (注)Internet Explorer では、キャッシュは個々のユーザ毎に存在します。このフラグを使用してキャッシュの場所を求めてください。</summary>
        CSIDL_INTERNET_CACHE = 32

        ''' <summary>
        ''' Shell folder that holds Internet cookies.
        ''' </summary>
        CSIDL_COOKIES = 33

        ''' <summary>
        ''' Shell folder that holds Internet history.
        ''' </summary>
        CSIDL_HISTORY = 34

        ''' <summary>
        ''' Application data shared by all users.
        ''' </summary>
        CSIDL_COMMON_APPDATA = 35
        ''' <summary>Windows ディレクトリか、またはその場所へのジャンクション</summary>
        CSIDL_WINDOWS = 36
        ''' <summary>システムディレクトリかまたはその場所へのジャンクション (Windows 2000 の場合 > System32)</summary>
        CSIDL_SYSTEM = 37
        ''' <summary> Program Files ディレクトリか、またはこの場所へのジャンクション (Windows 2000 の場合 > Program Files)</summary>
        CSIDL_PROGRAM_FILES = 38

        ''' <summary>
        ''' The user's My Pictures folder.
        ''' </summary>
        CSIDL_MYPICTURES = 39
        ''' <summary>Windows 2000: ユーザのプロフィールフォルダ</summary>
        CSIDL_PROFILE = 40

        ''' <summary>
        ''' 32-bit system directory.
        ''' </summary>
        CSIDL_SYSTEMX86 = 41

        ''' <summary>
        ''' 32-bit Program Files directory.
        ''' </summary>
        CSIDL_PROGRAM_FILESX86 = 42

        ''' <summary>
        ''' Common Files folder under Program Files.
        ''' </summary>
        CSIDL_PROGRAM_FILES_COMMON = 43

        ''' <summary>
        ''' Common Files folder under the 32-bit Program Files.
        ''' </summary>
        CSIDL_PROGRAM_FILES_COMMONX86 = 44

        ''' <summary>
        ''' Templates shared by all users.
        ''' </summary>
        CSIDL_COMMON_TEMPLATES = 45

        ''' <summary>
        ''' Documents shared by all users.
        ''' </summary>
        CSIDL_COMMON_DOCUMENTS = 46

        ''' <summary>
        ''' Administrative tools shared by all users.
        ''' </summary>
        CSIDL_COMMON_ADMINTOOLS = 47

        ''' <summary>
        ''' The user's administrative tools.
        ''' </summary>
        CSIDL_ADMINTOOLS = 48

        ''' <summary>
        ''' Network and dial-up connections virtual folder.
        ''' </summary>
        CSIDL_CONNECTIONS = 49
    End Enum

    ''' <summary>ソート順</summary>
    Public Enum SortOrder As Integer

        ''' <summary>昇順</summary>
        Ascending = 0
        ''' <summary>降順</summary>
        Descending = 1

    End Enum

    ''' <summary>ソート型</summary>
    Public Enum SortType As Integer

        ''' <summary>数値</summary>
        ByNumber = 0
        ''' <summary>文字列</summary>
        ByString = 1

    End Enum

    ''' <summary>文字列の位置</summary>
    Public Enum StringPosition As Byte

        ''' <summary>右辺</summary>
        RightSide
        ''' <summary>左辺</summary>
        LeftSide
        ''' <summary>右辺および左辺</summary>
        Both

    End Enum

    ''' <summary>SQL変換形式(ZenneRen.Tosql)</summary>
    Public Enum ToSQLType As Integer

        ''' <summary>数値</summary>
        Number

        ''' <summary>ORACLEの文字列</summary>
        OraString
        ''' <summary>ORACLEの日付</summary>
        OraDate
        ''' <summary>ORACLEの時刻</summary>
        OraTime
        ''' <summary>ORACLEの日付時刻</summary>
        OraDateTime

        ''' <summary>JETの文字列</summary>
        JetString
        ''' <summary>JETの日付</summary>
        JetDate
        ''' <summary>JETの時刻</summary>
        JetTime
        ''' <summary>JETの日付時刻</summary>
        JetDateTime

        ''' <summary>PostgreSQLの文字列</summary>
        PgString
        ''' <summary>PostgreSQLの日付</summary>
        PgDate
        ''' <summary>PostgreSQLの時刻</summary>
        PgTime
        ''' <summary>PostgreSQLの日付時刻</summary>
        PgDateTime

    End Enum

#End Region

    ''' <summary>
    ''' Holds the mutex created by the most recent IsDoubleStart(idName) call. Keeping it in a
    ''' Shared field keeps the object reachable for the life of the process, so the named mutex the
    ''' thread acquired is not closed by garbage collection.
    ''' </summary>
    Friend Shared Mutex As Mutex

#Region "Date関数"

    ''' <summary>
    ''' ひと月の最終日を返します。
    ''' </summary>
    ''' <param name="dateAny">この日付の属する月の最終日が返されます。</param>
    Friend Shared Function TheLastDayOfThisMonth(ByVal dateAny As Date) As Date

        ' DateSerial rolls day 0 back to the last day of the previous month, and month 13 rolls
        ' into January of the next year. For a February date this evaluates DateSerial(Y, 3, 0),
        ' which is February 28 or 29. The time of day in dateAny is dropped, so the result is at
        ' midnight.
        TheLastDayOfThisMonth = DateSerial(Year(dateAny), Month(dateAny) + 1, 0)

    End Function

    ''' <summary>
    ''' ひと月の最初日を返します。
    ''' </summary>
    ''' <param name="dateAny">この日付の属する月の最初日が返されます。</param>
    Friend Shared Function TheFirstDayOfThisMonth(ByVal dateAny As Date) As Date

        ' Rebuilds the date from year and month only, so the day and the time of dateAny are both
        ' discarded.
        TheFirstDayOfThisMonth = DateSerial(Year(dateAny), Month(dateAny), 1)

    End Function

    ''' <summary>
    ''' Builds the date at midnight and then adds the time parts as offsets instead of validating
    ''' them. Hour 25 therefore lands on the next day, and minute 90 adds an hour and a half.
    ''' </summary>
    Friend Shared Function DateTimeSerial(ByVal year As Integer, ByVal month As Integer, ByVal day As Integer, ByVal hour As Integer, ByVal minute As Integer, ByVal second As Integer) As Date

        ' DateSerial accepts out-of-range months and days and rolls them over, for example month
        ' 13 becomes January of year + 1.
        Dim result As DateTime = DateSerial(year, month, day)

        ' A negative hour acts as a flag to skip the time entirely, so minute and second are
        ' ignored and midnight is returned.
        If hour >= 0 Then
            result = result.AddHours(hour)
            result = result.AddMinutes(minute)
            result = result.AddSeconds(second)
        End If

        Return result

    End Function

    ''' <summary>
    ''' Date-only overload. The result is at midnight, the same as the six-argument form with a
    ''' negative hour.
    ''' </summary>
    Friend Shared Function DateTimeSerial(ByVal year As Integer, ByVal month As Integer, ByVal day As Integer) As Date

        Return DateSerial(year, month, day)

    End Function

#End Region

    ''' <summary>
    '''  特殊フォルダのパスの取得
    ''' </summary>
    ''' <param name="CSIDL">列挙体のフォルダ</param>
    ''' <returns>該当フォルダ</returns>
    Friend Shared Function GetSpecialFolderPath(ByVal CSIDL As CSIDL) As String

        Dim strPath As String
        Dim idl As Integer
        Dim lngRtn As Integer

        'メモリ確保
        strPath = Space(260)

        ' Owner window 0 means no parent window. On success idl receives the ID list, which must
        ' be freed on every path that follows.
        lngRtn = SHGetSpecialFolderLocation(0, CInt(CSIDL), idl)
        If lngRtn = 0 Then
            ' SHGetPathFromIDList fills the 260-space buffer allocated above.
            If SHGetPathFromIDList(idl, strPath) Then
                ' Freed before the path is returned, because the path has already been copied into
                ' strPath and the ID list is no longer needed.
                CoTaskMemFree(idl)
                'Nullを含まない場合Nullが返るので、Nullの位置まで文字列を渡す
                Return strPath.Substring(0, strPath.IndexOf(vbNullChar))
            Else
                CoTaskMemFree(idl)
                ' An empty string is the only failure signal, so callers must check for "" rather
                ' than catch an exception.
                Return ""
            End If
        Else
            CoTaskMemFree(idl)
            Return ""
        End If
    End Function

#Region "ミューテックス"
    ''' <summary>
    ''' 二重起動チェック
    ''' </summary>
    ''' <param name="idName">ミューテックス用のID</param>
    ''' <remarks>二重起動チェック</remarks>
    Friend Shared Function IsDoubleStart(ByVal idName As String) As Boolean

        ' A named mutex is shared by every process that opens the same idName. initialOwner False
        ' means the constructor does not take ownership, and WaitOne below does.
        Mutex = New Mutex(False, idName)

        ' A zero timeout makes this a non-blocking try. Failure means another owner holds the
        ' mutex, so the call reports a second start.
        If Not Mutex.WaitOne(0, False) Then
            Return True
        End If

        ' On success the calling thread owns the mutex until it is released or the process ends.
        ' The Shared field holds the reference that keeps the mutex alive.
        GC.KeepAlive(Mutex)

        Return False

    End Function

    ''' <summary>
    ''' 二重起動チェック
    ''' </summary>
    ''' <remarks>二重起動チェック</remarks>
    Friend Shared Function IsDoubleStart() As Boolean

        '多重起動防止
        If System.Diagnostics.Process.GetProcessesByName _
            (System.Diagnostics.Process.GetCurrentProcess.ProcessName).GetUpperBound(0) > 0 Then
            ' GetProcessesByName also returns the current process, so an upper bound above 0 means
            ' at least two processes share this name. A single copy gives an array of length 1,
            ' upper bound 0, and the call returns False.
            Return True
        Else
            Return False
        End If

    End Function
#End Region

#Region "ArraySort関数"

    ''' <summary>
    ''' 2次元配列ソート
    ''' </summary>
    ''' <param name="arrayObj">2次元配列</param>
    ''' <param name="key">基準列</param>
    ''' <param name="order">昇順・降順</param>
    ''' <param name="sortType">ソート型</param>
    ''' <param name="lower">ソートする開始序数位置</param>
    ''' <param name="upper">ソートする終了序数位置</param>
    Friend Shared Sub ArraySort(ByRef arrayObj As Object(,),
                                ByVal key As Integer,
                                ByVal order As SortOrder,
                                ByVal sortType As SortType,
                                Optional ByVal lower As Integer = -1,
                                Optional ByVal upper As Integer = -1)

        ' key is a column index in the first dimension. It is checked once here, before any row is
        ' read or moved.
        If key < 0 OrElse key > arrayObj.GetUpperBound(0) Then
            Throw New InvalidAccessException("keyが、範囲を超えています。")
        End If

        ' String keys are quicksorted directly over the requested range. The numeric path below
        ' first separates rows whose key is not numeric, because CDbl would throw on them.
        If sortType = SortType.ByString Then
            ArraySortA(arrayObj, key, order, sortType, lower, upper)
        Else

            ' Numeric path. Rows are split into a numeric-key buffer and a non-numeric-key buffer,
            ' each buffer is sorted on its own, and the rows are written back. Ascending puts
            ' numeric rows first, and descending puts non-numeric rows first. Keys 3, "a", 1
            ' become 1, 3, "a" ascending and "a", 3, 1 descending.
            Dim numberOfKey As Integer
            Dim i As Integer

            ' Omitted bounds default to the whole second dimension.
            If lower = -1 Then
                lower = 0
            End If
            If upper = -1 Then
                upper = arrayObj.GetUpperBound(1)
            End If
            ' Upper bound -1 means the array has no rows, so there is nothing to sort.
            If upper = -1 Then
                Exit Sub
            End If

            ' Last column index. Every column of a row is copied, so records stay intact.
            numberOfKey = arrayObj.GetUpperBound(0)

            ' These counts size the two buffers. strArray gets numberOfNotNumeric rows and
            ' numArray gets the rest of the range. For rows 0..4 with two non-numeric keys,
            ' numArray's row bound is 4 - 0 - 2 = 2, which is three rows.
            Dim numberOfNotNumeric As Integer = 0
            Dim numberOfLast As Integer = 0
            Dim recNumber As Integer = 0
            Dim counter As Integer = 0
            Dim strArrayLast As Integer = 0
            Dim numArrayLast As Integer = 0
            Dim strArray As Object(,)
            Dim numArray As Object(,)

            '設定範囲または最終行より対象が数値では無い項目を検索し個数をカウント
            For i = lower To upper
                If Not IsNumeric(arrayObj(key, i)) Then
                    numberOfNotNumeric += 1
                End If
            Next i

            'キーに指定され数値では無い項目を格納する配列を作成
            strArray = New Object(arrayObj.GetUpperBound(0), numberOfNotNumeric - 1) {}
            'キーに指定され数値の項目を格納する配列を作成
            numArray = New Object(arrayObj.GetUpperBound(0), upper - lower - numberOfNotNumeric) {}

            'キーに指定された項目が数値では無い項目を格納する配列にレコードを設定
            For i = lower To upper
                ' IsNumeric accepts numeric strings such as "12", so those rows go to the numeric
                ' buffer and are compared through CDbl. Rows keep their original order inside each
                ' buffer.
                If Not IsNumeric(arrayObj(key, i)) Then
                    For counter = 0 To numberOfKey
                        strArray(counter, strArrayLast) = arrayObj(counter, i)
                    Next counter
                    strArrayLast += 1
                Else
                    'キーに指定された項目が数値の項目を格納する配列にレコードを設定
                    For counter = 0 To numberOfKey
                        numArray(counter, numArrayLast) = arrayObj(counter, i)
                    Next counter
                    numArrayLast += 1
                End If
            Next i

            '文字列を格納する配列を比較型で昇順ソート
            ArraySortA(strArray, key, order, SortType.ByString)
            '数値を格納する配列を数値型でソート
            ArraySortA(numArray, key, order, sortType)

            ' The write indexes are reused as read positions for copying the sorted buffers back.
            strArrayLast = 0
            numArrayLast = 0

            '最終行を設定
            numberOfLast = upper - numberOfNotNumeric

            ' Ascending writes numeric rows from lower through numberOfLast = upper -
            ' numberOfNotNumeric, then non-numeric rows. With lower 0, upper 4 and two non-numeric
            ' keys, rows 0..2 are numeric and rows 3..4 are non-numeric.
            If order = SortOrder.Ascending Then
                'ソート後の配列へ数値が格納された配列と数値以外の配列を格納
                For recNumber = lower To upper
                    If recNumber <= numberOfLast Then
                        For counter = 0 To numberOfKey
                            arrayObj(counter, recNumber) = numArray(counter, numArrayLast)
                        Next counter
                        numArrayLast += 1
                    Else
                        For counter = 0 To numberOfKey
                            arrayObj(counter, recNumber) = strArray(counter, strArrayLast)
                        Next counter
                        strArrayLast += 1
                    End If
                Next recNumber
            Else
                'ソート後の配列へ数値以外の配列の値と数値が格納された配列を格納
                For recNumber = lower To upper
                    ' Descending writes the first numberOfNotNumeric rows of the range from
                    ' strArray. With lower 2 and two non-numeric keys, rows 2 and 3 get the string
                    ' rows and the numeric rows follow.
                    If recNumber <= lower + numberOfNotNumeric - 1 Then
                        For counter = 0 To numberOfKey
                            arrayObj(counter, recNumber) = strArray(counter, strArrayLast)
                        Next counter
                        strArrayLast += 1
                    Else
                        For counter = 0 To numberOfKey
                            arrayObj(counter, recNumber) = numArray(counter, numArrayLast)
                        Next counter
                        numArrayLast += 1
                    End If
                Next recNumber
            End If

        End If

    End Sub

    ''' <summary>
    ''' Recursive Hoare-style quicksort of rows lower..upper, comparing only column key, with CDbl
    ''' or CStr chosen by sortType. The sort is not stable, so rows with equal keys may change
    ''' order. Every key in the range must convert under the chosen type, which is why ArraySort
    ''' separates non-numeric keys first.
    ''' </summary>
    Private Shared Sub ArraySortA(ByRef arrayObj As Object(,),
                                  ByVal key As Integer,
                                  ByVal order As SortOrder,
                                  ByVal sortType As SortType,
                                  Optional ByVal lower As Integer = -1,
                                  Optional ByVal upper As Integer = -1)

        Dim Left As Integer = 0, Right As Integer = 0
        Dim maxIndex As Integer
        Dim comparison() As Object
        Dim tmp() As Object
        Dim i As Integer = 0

        ' The two scratch rows are sized to the column count, so one whole row can be held at a
        ' time.
        maxIndex = arrayObj.GetUpperBound(0)
        ReDim comparison(maxIndex)
        ReDim tmp(maxIndex)

        If lower = -1 Then
            lower = 0
        End If
        If upper = -1 Then
            upper = arrayObj.GetUpperBound(1)
        End If

        If upper = -1 Then
            Exit Sub
        End If

        'ソートの基準を有効レコードの中間にあるレコードにとる
        For i = 0 To maxIndex
            ' The middle row is copied by value, so later swaps that move that row do not change
            ' the pivot. For lower 0 and upper 5 the pivot is row 2.
            comparison(i) = arrayObj(i, (lower + upper) \ 2)
        Next

        Left = lower
        Right = upper

        Do
            'ソートの基準と比較しレコード位置を特定
            If order = SortOrder.Ascending Then
                If sortType = SortType.ByNumber Then
                    ' Numeric keys go through CDbl, so fractions are kept when comparing. For
                    ' example, 1.2 sorts before 1.4.
                    Do While CDbl(arrayObj(key, Left)) < CDbl(comparison(key))
                        Left = Left + 1
                    Loop
                    Do While CDbl(arrayObj(key, Right)) > CDbl(comparison(key))
                        Right = Right - 1
                    Loop
                Else
                    ' String comparison uses the Visual Basic relational operators, so ordering
                    ' follows the Option Compare setting in force.
                    Do While CStr(arrayObj(key, Left)) < CStr(comparison(key))
                        Left = Left + 1
                    Loop
                    Do While CStr(arrayObj(key, Right)) > CStr(comparison(key))
                        Right = Right - 1
                    Loop
                End If
            Else
                If sortType = SortType.ByNumber Then
                    ' Descending reverses the comparisons. Both scans stop on an element equal to
                    ' the pivot, which keeps Left and Right inside the range.
                    Do While CDbl(arrayObj(key, Left)) > CDbl(comparison(key))
                        Left = Left + 1
                    Loop
                    Do While CDbl(arrayObj(key, Right)) < CDbl(comparison(key))
                        Right = Right - 1
                    Loop
                Else
                    Do While CStr(arrayObj(key, Left)) > CStr(comparison(key))
                        Left = Left + 1
                    Loop
                    Do While CStr(arrayObj(key, Right)) < CStr(comparison(key))
                        Right = Right - 1
                    Loop
                End If
            End If

            'もしレコードが同一でなかったらレコードすり替え
            If (Left >= Right) Then Exit Do
            ' Swaps every column of the two rows, not just the key, so each record moves as a
            ' unit.
            For i = 0 To maxIndex
                tmp(i) = arrayObj(i, Left)
                arrayObj(i, Left) = arrayObj(i, Right)
                arrayObj(i, Right) = tmp(i)
            Next
            ' Steps past the two rows just swapped, so the next scans start on unplaced rows.
            Left = Left + 1
            Right = Right - 1
        Loop

        ' Recurses only when the left part has at least two rows. After partitioning, rows
        ' lower..Left-1 are on the pivot's side of the order and rows Right+1..upper are on the
        ' other side.
        If lower < Left - 1 Then
            ArraySortA(arrayObj, key, order, sortType, lower, Left - 1)
        End If
        ' Right part, sorted under the same two-row condition.
        If upper > Right + 1 Then
            ArraySortA(arrayObj, key, order, sortType, Right + 1, upper)
        End If

    End Sub

    ''' <summary>
    ''' 2次元配列を数値型ソート
    ''' </summary>
    ''' <param name="arrayDouble">2次元配列</param>
    ''' <param name="key">基準列</param>
    ''' <param name="order">昇順・降順</param>
    ''' <param name="lower">ソートする開始序数位置</param>
    ''' <param name="upper">ソートする終了序数位置</param>
    Friend Shared Sub ArraySort(ByRef arrayDouble(,) As Double, ByVal key As Integer, ByVal order As SortOrder,
                                Optional ByVal lower As Integer = -1, Optional ByVal upper As Integer = -1)
        Dim Left As Integer = 0, Right As Integer = 0
        Dim maxIndex As Integer
        Dim comparison() As Double
        Dim tmp() As Double
        Dim i As Integer = 0

        ' Same quicksort as ArraySortA, specialised to Double, so keys compare directly with no
        ' conversion or numeric split.
        maxIndex = arrayDouble.GetUpperBound(0)
        ReDim comparison(maxIndex)
        ReDim tmp(maxIndex)

        ' This overload recurses into itself, so the key check and the default bounds run again at
        ' every level.
        If key < 0 OrElse key > maxIndex Then
            Throw New InvalidAccessException("keyが、範囲を超えています。")
        End If
        If lower = -1 Then
            lower = 0
        End If
        If upper = -1 Then
            upper = arrayDouble.GetUpperBound(1)
        End If
        If upper = -1 Then
            Exit Sub
        End If

        'ソートの基準を有効レコードの中間にあるレコードにとる
        For i = 0 To maxIndex
            ' The pivot row is copied out so swaps cannot change it mid-partition.
            comparison(i) = arrayDouble(i, (lower + upper) \ 2)
        Next

        Left = lower
        Right = upper

        Do
            'ソートの基準と比較しレコード位置を特定
            If order = SortOrder.Ascending Then
                Do While arrayDouble(key, Left) < comparison(key) : Left = Left + 1 : Loop
                Do While arrayDouble(key, Right) > comparison(key) : Right = Right - 1 : Loop
            Else
                Do While arrayDouble(key, Left) > comparison(key) : Left = Left + 1 : Loop
                Do While arrayDouble(key, Right) < comparison(key) : Right = Right - 1 : Loop
            End If

            'もしレコードが同一でなかったらレコードすり替え
            If (Left >= Right) Then Exit Do
            ' All columns of the row are exchanged, which keeps records together.
            For i = 0 To maxIndex
                tmp(i) = arrayDouble(i, Left)
                arrayDouble(i, Left) = arrayDouble(i, Right)
                arrayDouble(i, Right) = tmp(i)
            Next
            Left = Left + 1
            Right = Right - 1
        Loop

        ' Recursive calls pass explicit bounds, so the -1 defaults apply only to the outermost
        ' call.
        If lower < Left - 1 Then ArraySort(arrayDouble, key, order, lower, Left - 1)
        If upper > Right + 1 Then ArraySort(arrayDouble, key, order, Right + 1, upper)
    End Sub

    ''' <summary>
    ''' 2次元配列を文字列型ソート
    ''' </summary>
    ''' <param name="arrayStr">2次元配列</param>
    ''' <param name="key">基準列</param>
    ''' <param name="order">昇順・降順</param>
    ''' <param name="lower">ソートする開始序数位置</param>
    ''' <param name="upper">ソートする終了序数位置</param>
    Friend Shared Sub ArraySort(ByRef arrayStr(,) As String, ByVal key As Integer, ByVal order As SortOrder,
                                Optional ByVal lower As Integer = -1, Optional ByVal upper As Integer = -1)
        Dim Left As Integer = 0, Right As Integer = 0
        Dim maxIndex As Integer
        Dim comparison() As String
        Dim tmp() As String
        Dim i As Integer = 0

        ' String version of the same quicksort. The Visual Basic string operators treat Nothing as
        ' an empty string, so Nothing keys sort with "".
        maxIndex = arrayStr.GetUpperBound(0)
        ReDim comparison(maxIndex)
        ReDim tmp(maxIndex)

        ' Checked again on each recursive call.
        If key < 0 OrElse key > maxIndex Then
            Throw New InvalidAccessException("keyが、範囲を超えています。")
        End If
        If lower = -1 Then
            lower = 0
        End If
        If upper = -1 Then
            upper = arrayStr.GetUpperBound(1)
        End If
        If upper = -1 Then
            Exit Sub
        End If
        'ソートの基準を有効レコードの中間にあるレコードにとる
        For i = 0 To maxIndex
            comparison(i) = arrayStr(i, (lower + upper) \ 2)
        Next

        Left = lower
        Right = upper

        Do
            'ソートの基準と比較しレコード位置を特定
            If order = SortOrder.Ascending Then
                Do While arrayStr(key, Left) < comparison(key) : Left = Left + 1 : Loop
                Do While arrayStr(key, Right) > comparison(key) : Right = Right - 1 : Loop
            Else
                Do While arrayStr(key, Left) > comparison(key) : Left = Left + 1 : Loop
                Do While arrayStr(key, Right) < comparison(key) : Right = Right - 1 : Loop
            End If

            'もしレコードが同一でなかったらレコードすり替え
            If (Left >= Right) Then Exit Do
            ' Whole-row swap, the same as the other overloads.
            For i = 0 To maxIndex
                tmp(i) = arrayStr(i, Left)
                arrayStr(i, Left) = arrayStr(i, Right)
                arrayStr(i, Right) = tmp(i)
            Next
            Left = Left + 1
            Right = Right - 1
        Loop

        ' Recurses into parts that have at least two rows.
        If lower < Left - 1 Then ArraySort(arrayStr, key, order, lower, Left - 1)
        If upper > Right + 1 Then ArraySort(arrayStr, key, order, Right + 1, upper)
    End Sub
#End Region

    ''' <summary>
    ''' クラスコピー関数
    ''' </summary>
    ''' <param name="sourceClass">コピー元クラス</param>
    ''' <param name="destinationClass">コピー先クラス</param>
    ''' <param name="withField">プライベートクラスもコピーする</param>
    ''' <param name="exclusionList">除外リスト</param>
    Friend Shared Sub CopyProperties(sourceClass As Object, destinationClass As Object, Optional withField As Boolean = False, Optional exclusionList As String = "")

        ' Copies public members from sourceClass to the same-named members of destinationClass by
        ' reflection. The two objects may be of different types. A destination member is set only
        ' when its type is not a class, so value types such as Integer, Date and enums are copied,
        ' while String and other reference-type members are skipped.
        Dim f As Integer
        Dim sourceProperties As PropertyInfo(), destinationProperty As PropertyInfo
        Dim sourceFields As FieldInfo(), destinationField As FieldInfo
        Dim element As String() = Nothing
        Dim arrayFindFirst As Integer = -1

        ' exclusionList is split on "," with no trimming, so "A, B" excludes "A" and " B". Names
        ' must match exactly.
        If exclusionList <> "" Then
            element = GetElement(exclusionList, ",")
        End If

        'PROPERTIES
        sourceProperties = sourceClass.GetType().GetProperties()
        If sourceProperties.GetUpperBound(0) >= 0 Then
            For f = 0 To sourceProperties.GetUpperBound(0)
                ' Matches by name only. If a same-named member has an incompatible type, SetValue
                ' throws.
                destinationProperty = destinationClass.GetType().GetProperty(sourceProperties(f).Name)
                ' Read-only destination properties are skipped through CanWrite.
                If Not IsNothing(destinationProperty) AndAlso destinationProperty.PropertyType.IsClass = False AndAlso destinationProperty.CanWrite Then
                    If exclusionList <> "" Then 'Is There Items?
                        If FindFirst(element, sourceProperties(f).Name) = -1 Then
                            ' GetValue with a Nothing index reads the property as a plain,
                            ' non-indexed property.
                            destinationProperty.SetValue(destinationClass, sourceProperties(f).GetValue(sourceClass, Nothing), Nothing)

                        End If
                    Else
                        destinationProperty.SetValue(destinationClass, sourceProperties(f).GetValue(sourceClass, Nothing), Nothing)

                    End If
                End If
            Next
        End If
        'FIELDS
        If withField = True Then
            ' GetFields without binding flags returns public fields only. Fields are copied only
            ' when withField is True.
            sourceFields = sourceClass.GetType().GetFields()
            If sourceFields.GetUpperBound(0) >= 0 Then
                For f = 0 To sourceFields.GetUpperBound(0)
                    destinationField = destinationClass.GetType().GetField(sourceFields(f).Name)
                    ' Fields have no CanWrite test. Only the class-type filter and the exclusion
                    ' list apply.
                    If Not IsNothing(destinationField) AndAlso destinationField.FieldType.IsClass = False Then
                        If exclusionList <> "" Then 'Is There Items?
                            If FindFirst(element, sourceFields(f).Name) = -1 Then
                                destinationField.SetValue(destinationClass, sourceFields(f).GetValue(sourceClass))
                            End If
                        Else
                            destinationField.SetValue(destinationClass, sourceFields(f).GetValue(sourceClass))
                        End If
                    End If
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' 配列中で最初に一致した項目の要素を返します。
    ''' </summary>
    ''' <param name="Array">検索対象の配列</param>
    ''' <param name="comparisonObject">一致と判断する項目のObjectçp</param>
    ''' <returns>一致位置(該当項目なしの場合 -1)</returns>
    Friend Shared Function FindFirst(ByVal Array As Object(), ByVal comparisonObject As Object) As Integer

        ' Compares ToString of each element with ToString of comparisonObject and returns the
        ' first matching index. An empty array has upper bound -1, so the loop does not run and -1
        ' is returned.
        Dim index As Integer
        For index = 0 To Array.GetUpperBound(0)
            If Array(index).ToString = comparisonObject.ToString Then
                Return index
            End If
        Next

        Return -1

    End Function

    ''' <summary>
    ''' SQL文字列変換
    ''' </summary>
    ''' <param name="value">変換するデータ</param>
    ''' <param name="Type">変換形式</param>
    ''' <returns>変換された文字列</returns>
    Friend Shared Function ToSQL(ByVal value As Object, ByVal Type As ToSQLType) As String

        Dim ansSTR As String

        ' Nothing and DBNull are caught here. An empty string is handled by each case below.
        If IsNothing(value) OrElse IsDBNull(value) Then
            Return "NULL"
        End If

        Select Case Type

            ' CDec keeps the exact decimal digits. If the Decimal conversion throws, for example
            ' on a value beyond Decimal range, the value goes through CDbl with the "f" format,
            ' which gives two decimals. Both conversions use the current culture, so the decimal
            ' separator follows the locale.
            Case ToSQLType.Number
                Try
                    ansSTR = CDec(value).ToString()
                Catch ex As Exception
                    ansSTR = CDbl(value).ToString("f")
                End Try
                Return ansSTR

            ' PostgreSQL escape string. An empty string becomes NULL rather than ''.
            Case ToSQLType.PgString
                Dim str As String = value.ToString

                If IsNothingOrBlank(str) Then
                    Return "NULL"
                End If

                ' Quotes and backslashes are both doubled inside an escape string literal. For
                ' example, O'Neil\x becomes E'O''Neil\\x'.
                str = str.Replace("'", "''")
                ' Neither replacement produces the other's character, so the order of the two
                ' Replace calls does not change the result.
                str = str.Replace("\", "\\")

                Return "E'" & str & "'"

            Case ToSQLType.PgDate
                ' CDate accepts Date values or strings parsed with the current culture, and a
                ' string that cannot be parsed throws.
                Return "'" & CDate(value).ToString("yyyy-MM-dd") & "'"

            Case ToSQLType.PgTime
                ' "H" gives no leading zero on the hour, for example 9:05:00.
                Return "'" & CDate(value).ToString("H:mm:ss") & "'"

            Case ToSQLType.PgDateTime
                Return "'" & CDate(value).ToString("yyyy-MM-dd H:mm:ss") & "'"

            Case ToSQLType.OraString
                Dim str As String = value.ToString

                If IsNothingOrBlank(str) Then
                    Return "NULL"
                End If

                ' Oracle string literal. Only single quotes need doubling, and an empty string
                ' still becomes NULL.
                str = str.Replace("'", "''")

                Return "'" & str & "'"

            Case ToSQLType.OraDate
                ' The TO_DATE mask matches the .NET format, so Oracle parses exactly the text
                ' produced here.
                Return "TO_DATE('" & CDate(value).ToString("yyyy-MM-dd") & "','YYYY-MM-DD')"

            Case ToSQLType.OraTime
                ' HH24 also accepts the unpadded hour that "H" produces.
                Return "TO_DATE('" & CDate(value).ToString("H:mm:ss") & "','HH24:MI:SS')"

            Case ToSQLType.OraDateTime
                Return "TO_DATE('" & CDate(value).ToString("yyyy-MM-dd H:mm:ss") & "','YYYY-MM-DD HH24:MI:SS')"

            Case ToSQLType.JetString
                Dim str As String = value.ToString

                If IsNothingOrBlank(str) Then
                    Return "NULL"
                End If

                ' Jet string literals are delimited with double quotes, so embedded double quotes
                ' are doubled: He said "hi" becomes "He said ""hi""".
                str = str.Replace("""", """""")

                Return """" & str & """"

            Case ToSQLType.JetDate
                ' The invariant culture is needed because "/" in a custom format is the culture's
                ' date separator. This keeps Jet's month-first #MM/dd/yyyy# form in every locale.
                Return "#" & CDate(value).ToString("MM/dd/yyyy", Globalization.CultureInfo.InvariantCulture) & "#"

            Case ToSQLType.JetTime
                ' No culture is passed here, so ":" is the current culture's time separator.
                Return "#" & CDate(value).ToString("H:mm:ss") & "#"

            Case ToSQLType.JetDateTime
                Return "#" & CDate(value).ToString("MM/dd/yyyy H:mm:ss", Globalization.CultureInfo.InvariantCulture) & "#"

            Case Else
                ' Unlisted enum values yield NULL and raise no error.
                Return "NULL"

        End Select

    End Function

    ''' <summary>
    ''' 指定の浮動小数点数を指定書式の文字列にして返します。
    ''' </summary>
    ''' <param name="DateA">文字列化する時刻</param>
    ''' <returns>文字列化された時刻</returns>
    Friend Shared Function ToKsDateTimeString(ByVal DateA As Date) As String

        Dim formatString As String
        Dim OADate As Double

        ' OADate counts days from the OLE base date, with the time as a fraction. Below 1.0 the
        ' date part is the base date itself, so only the time is shown. For example, 0.5 gives
        ' "#12:00:00#".
        OADate = Math.Abs(DateA.ToOADate)

        If OADate < 1.0 Then
            '時間のみなので時間のみ表示する
            formatString = DateA.ToString("HH:mm:ss")
        Else
            ' A whole-number OADate means midnight, so only the date is shown. A fractional value
            ' such as N + 0.25 shows date and time, with 06:00:00.
            If OADate = Math.Floor(OADate) Then
                '日付のみなので日付のみ表示する
                formatString = Format(DateA, "yyyy-MM-dd")
            Else
                formatString = Format(DateA, "yyyy-MM-dd HH:mm:ss")
            End If
        End If

        ' The # wrapper is what FromKsDateTimeString strips with RidWrapper.
        Return "#" & formatString & "#"

    End Function

    ''' <summary>
    ''' 指定のKsDateTimeStringを指定書式の文字列のDateに変換します｡
    ''' </summary>
    ''' <param name="KsDateTimeString">時刻文字列</param>
    ''' <returns>KsDateTime値</returns>
    Friend Shared Function FromKsDateTimeString(ByVal KsDateTimeString As String) As Date

        ' Parses the three forms that ToKsDateTimeString writes: "y-M-d H:m:s", "y-M-d" and
        ' "H:m:s". Each part is read with CInt, and Calendar.ToDateTime rejects out-of-range
        ' values by throwing.
        Dim ivc As Globalization.Calendar = Globalization.CultureInfo.InvariantCulture.Calendar
        Dim ymdData() As String = Nothing
        Dim timeData() As String = Nothing
        Dim ymdStrAry(2) As String
        Dim timeStrAry(2) As String
        Dim ymdAry(2) As Integer
        Dim timeAry(2) As Integer
        Dim cnt As Integer

        ' Removes a # only when one is present at both ends. Unwrapped text passes through
        ' unchanged.
        KsDateTimeString = RidWrapper(KsDateTimeString, "#")

        ' IndexOf > 0 ignores a separator in the first position, so a leading "-" does not select
        ' a date form.
        If KsDateTimeString.IndexOf("-") > 0 AndAlso KsDateTimeString.IndexOf(":") > 0 Then
            ' The date and time halves are split on a single space, and each half must have three
            ' parts or the indexing below throws.
            ymdData = GetElement(KsDateTimeString, " ")
            ymdStrAry = GetElement(ymdData(0), "-")
            timeStrAry = GetElement(ymdData(1), ":")
            For cnt = 0 To 2
                ymdAry(cnt) = CInt(ymdStrAry(cnt))
                timeAry(cnt) = CInt(timeStrAry(cnt))
            Next
            ' Years 0 to 28 become 2000 to 2028 and 29 to 99 become 1929 to 1999. For example, 05
            ' gives 2005 and 45 gives 1945.
            If ymdAry(0) < 100 AndAlso Not ymdAry(0) < 0 Then
                If ymdAry(0) < 29 Then
                    ymdAry(0) += 2000
                Else
                    ymdAry(0) += 1900
                End If
            End If
            Return ivc.ToDateTime(ymdAry(0), ymdAry(1), ymdAry(2), timeAry(0), timeAry(1), timeAry(2), 0)
        ElseIf KsDateTimeString.IndexOf("-") > 0 Then
            ymdStrAry = GetElement(KsDateTimeString, "-")
            For cnt = 0 To 2
                ymdAry(cnt) = CInt(ymdStrAry(cnt))
            Next
            ' Same two-digit year rule as the date-and-time form.
            If ymdAry(0) < 100 AndAlso Not ymdAry(0) < 0 Then
                If ymdAry(0) < 29 Then
                    ymdAry(0) += 2000
                Else
                    ymdAry(0) += 1900
                End If
            End If
            Return ivc.ToDateTime(ymdAry(0), ymdAry(1), ymdAry(2), 0, 0, 0, 0)
        ElseIf KsDateTimeString.IndexOf(":") > 0 Then
            ' Time-only form. It needs exactly hour, minute and second.
            timeStrAry = GetElement(KsDateTimeString, ":")
            For cnt = 0 To 2
                timeAry(cnt) = CInt(timeStrAry(cnt))
            Next
            ' Anchored to the OLE base date, so the value has OADate below 1.0 and
            ' ToKsDateTimeString writes it back as time only. For example, "#9:05:00#" gives
            ' 9:05:00 on that base date.
            Return ivc.ToDateTime(1899, 12, 30, timeAry(0), timeAry(1), timeAry(2), 0)
        Else
            ' Neither "-" nor ":" appears after the first character, so no known form matches.
            Throw New ArgumentException("KsDateTimeStringが、不正です。")
        End If

    End Function

    ''' <summary>
    ''' 文字列内の指定周囲文字を取り除いて返します。(Trim関数は指定の位置制限がありません)
    ''' </summary>
    ''' <param name="value">対象文字列</param>
    ''' <param name="wrapper">取り除く文字列</param>
    ''' <param name="position">取り除く位置の指定</param>
    Friend Shared Function RidWrapper(ByVal value As String, ByVal wrapper As String, Optional ByVal position As StringPosition = StringPosition.Both) As String

        ' Removes the wrapper once from the chosen side, and only when it is present there. With
        ' Both, it is removed only when it is present at both ends, so "#12:00#" gives "12:00" and
        ' "#x" is returned unchanged.
        Dim wpos As Integer = 0

        If value = "" Then
            Return value
        End If

        wpos = wrapper.Length

        Select Case position
            Case StringPosition.LeftSide
                If value.Substring(0, wpos) = wrapper Then
                    Return value.Substring(wpos)
                End If
            Case StringPosition.RightSide
                If value.Substring(value.Length - wpos, wpos) = wrapper Then
                    Return value.Substring(0, value.Length - wpos)
                End If
            Case StringPosition.Both
                If value.Substring(0, wpos) = wrapper And
                    value.Substring(value.Length - wpos, wpos) = wrapper Then
                    Return value.Substring(wpos, value.Length - wpos * 2)
                End If
        End Select

        Return value

    End Function

    ''' <summary>
    ''' 指定したセパレータで第○レコードをの文字列５を返します｡
    ''' </summary>
    ''' <param name="parameter">引き抜き元の文字列</param>
    ''' <param name="separator">セパレータ</param>
    ''' <returns>各要素が配列に含まれる文字列</returns>
    Friend Shared Function GetElement(ByVal parameter As String, ByVal separator As String) As String()

        ' Splits on the whole separator string, which may be several characters, and keeps empty
        ' fields. "a,,b" gives {"a", "", "b"} and "a," gives {"a", ""}.
        Dim recordNumber As Integer = 0
        Dim sepLen As Integer = 0
        Dim startPos As Integer = 0
        Dim recordPos As Integer = 0
        Dim result() As String = Nothing

        '(Paramaterの要素がなしの場合)
        If parameter = "" Then
            ' Empty input yields one empty element rather than an empty array, so callers can
            ' always read index 0.
            ReDim result(0)
            result(0) = ""
            Return result
        End If

        If separator = "" Then
            ' With no separator the whole string is the single element.
            ReDim result(0)
            result(0) = parameter
            Return result
        End If

        sepLen = separator.Length

        Do While True

            recordPos = parameter.IndexOf(separator, startPos)

            If recordPos = -1 Then
                'セパレータが最後の更に先の時

                Try
                    ' On the first pass result is Nothing, so GetUpperBound throws and the Catch
                    ' allocates the first slot. Each later pass grows the array by one slot and
                    ' keeps its contents.
                    ReDim Preserve result(result.GetUpperBound(0) + 1)
                Catch ex As Exception
                    ReDim result(0)
                End Try

                result(result.GetUpperBound(0)) = parameter.Substring(startPos)
                Exit Do

            Else
                'セパレータより終検索

                Try
                    ReDim Preserve result(result.GetUpperBound(0) + 1)
                Catch ex As Exception
                    ReDim result(0)
                End Try

                result(result.GetUpperBound(0)) = parameter.Substring(startPos, recordPos - startPos)
                ' Skips the full separator length, so "::" advances by two characters.
                startPos = recordPos + sepLen

            End If

            recordNumber += 1

        Loop

        Return result

    End Function

    ''' <summary>
    ''' 指定したセパレータで第○レコードをの文字列を返します｡
    ''' </summary>
    ''' <param name="parameter">引き抜き元の文字列</param>
    ''' <param name="separator">セパレータ</param>
    ''' <param name="index">抜き出す項目の添え字</param>
    ''' <returns>抜き出された項目</returns>
    Friend Shared Function GetElement(ByVal parameter As String, ByVal separator As String, ByVal index As Integer) As String

        Dim recordNumber As Integer = 0
        Dim sepLen As Integer = 0
        Dim startPos As Integer = 0
        Dim recordPos As Integer = 0

        '(Paramaterの要素無しの場合)
        If parameter = "" Or index < 0 Then
            Return ""
        End If

        If separator = "" Then
            Return parameter
        End If

        sepLen = separator.Length

        ' Walks the separators without building an array. For "a,b,c" with index 1, the first pass
        ' finds "," at 1 and moves startPos to 2, and the second pass stops with recordNumber 1,
        ' giving "b". Index 2 runs out of separators at recordNumber 2 and returns the tail "c".
        Do While True

            recordPos = parameter.IndexOf(separator, startPos)

            'セパレータより終検索
            If recordPos = -1 Then Exit Do
            If recordNumber = index Then Exit Do

            startPos = recordPos + sepLen
            recordNumber += 1

        Loop

        'レコード数がindexと一致しない場合(取り出すレコードが無い時)
        If recordNumber < index Then
            ' Fewer fields than index + 1. For "a,b,c", index 3 ends at recordNumber 2 and returns
            ' "".
            Return ""
        End If

        If recordPos = -1 Then
            Return parameter.Substring(startPos)
        Else
            Return parameter.Substring(startPos, recordPos - startPos)
        End If

    End Function

    ''' <summary>
    ''' 要素を追加または交換し文字列を返します｡
    ''' </summary>
    ''' <param name="parameter">入力文字列</param>
    ''' <param name="newElement">追加する要素</param>
    ''' <param name="separator">区切り文字</param>
    ''' <param name="index">追加する要素の位置</param>
    ''' <returns>要素が追加された文字列</returns>
    Friend Shared Function SetElement(ByVal parameter As String, ByVal newElement As Object, ByVal separator As String, ByVal index As Integer) As String

        Dim element() As String
        Dim maxIndex As Integer
        Dim counter As Integer = 0

        ' Splits, replaces or appends at index, and rejoins with the same separator. Empty input
        ' splits to {""}, so index 0 replaces that empty field.
        element = ZenneRen.GetElement(parameter, separator)

        maxIndex = element.GetUpperBound(0)

        If newElement Is Nothing Then
            newElement = ""
        End If

        ' Extending past the end leaves the gap slots as Nothing, and they join as empty strings.
        ' "a,b" with index 3 and "x" gives "a,b,,x".
        If maxIndex <= index Then
            ReDim Preserve element(index)
            element(index) = newElement.ToString
            maxIndex = index
        Else
            element(index) = newElement.ToString
        End If

        ' The first element is written without a separator and each later element is prefixed with
        ' one.
        For counter = 0 To maxIndex
            Select Case counter
                Case 0
                    parameter = element(counter)
                Case Else
                    parameter &= separator & element(counter)
            End Select
        Next counter

        Return parameter

    End Function

    ''' <summary>
    ''' 配列からセパレータで区切った文字列を作る
    ''' </summary>
    ''' <param name="ArrayElements">連結する配列</param>
    ''' <param name="separator">セパレータ</param>
    Friend Shared Function SetElement(ByVal ArrayElements As Object(), ByVal separator As String) As String

        ' Joins the ToString of each element. An empty array gives "".
        Dim result As String = ""
        Dim counter As Integer = 0

        For counter = 0 To ArrayElements.GetUpperBound(0)
            If counter = 0 Then
                result = ArrayElements(counter).ToString
            Else
                result &= separator & ArrayElements(counter).ToString
            End If
        Next

        Return result

    End Function

    ''' <summary>
    ''' ファイル名の末尾に数字を付加した文字列を返します。
    ''' </summary>
    ''' <param name="fileName">ファイル名</param>
    ''' <returns>新しいファイル名</returns>
    Friend Shared Function NewFileName(ByVal fileName As String) As String

        Dim extensionStr As String = ""
        Dim directoryAndNameStr As String = ""
        Dim resultStr As String = ""
        Dim counter As Integer = 0

        ' GetDirectoryName can return Nothing, for example for a root path, and If turns that into
        ' "" so Combine still works.
        extensionStr = System.IO.Path.GetExtension(fileName)
        directoryAndNameStr = System.IO.Path.Combine(If(System.IO.Path.GetDirectoryName(fileName), ""), _
                            System.IO.Path.GetFileNameWithoutExtension(fileName))


        resultStr = directoryAndNameStr

        ' Returns the name unchanged when it is free. Otherwise it tries _1, _2 and so on before
        ' the extension: if "out.txt" and "out_1.txt" exist, the result is "out_2.txt". Only
        ' existence is checked, and nothing is created.
        Do While My.Computer.FileSystem.FileExists(resultStr & extensionStr)
            counter += 1
            resultStr = directoryAndNameStr & "_" & counter.ToString
        Loop

        Return resultStr & extensionStr

    End Function

    ''' <summary>
    ''' フォルダ名の末尾に数字を付加した文字列を返します。
    ''' </summary>
    ''' <param name="directoryName">フォルダ名</param>
    ''' <returns>新しいフォルダ名</returns>
    Friend Shared Function NewDirectoryName(ByVal directoryName As String) As String

        Dim counter As Integer = 0

        Dim resultStr As String = ""

        resultStr = directoryName

        ' Same numbering as NewFileName, but the suffix goes on the end of the whole name because
        ' folders have no extension.
        Do While My.Computer.FileSystem.DirectoryExists(resultStr)
            counter += 1
            resultStr = directoryName & "_" & counter.ToString
        Loop

        Return resultStr

    End Function

    ''' <summary>
    ''' Nothingの時、指定の値を返します｡
    ''' </summary>
    ''' <param name="value">調べる値</param>
    ''' <param name="replace">置換する値</param>
    ''' <returns>NothingではないObject</returns>
    Friend Shared Function NVL(Of T)(ByVal value As Object, ByVal replace As T) As T

        ' Returns replace for both Nothing and DBNull, which suits values read from database rows.
        ' Any other value is converted with CType and throws if it cannot become T.
        If IsNothing(value) OrElse IsDBNull(value) Then
            Return replace
        Else
            Return CType(value, T)
        End If

    End Function

    ''' <summary>
    ''' String用 IsNothingOrBlank関数
    ''' </summary>
    ''' <param name="str">文字列</param>
    Friend Shared Function IsNothingOrBlank(ByVal str As String) As Boolean

        ' The Visual Basic = operator treats Nothing as equal to "", so the first test already
        ' covers both cases. Whitespace-only strings are not treated as blank.
        If str = "" OrElse str Is Nothing Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' 「ファイルを開く」ダイアログを表示する
    ''' </summary>
    ''' <param name="FileName">表示するファイル名</param>
    ''' <param name="AppWinStyle">ウィンドウの状態</param>
    Friend Shared Sub ShellOpenAs_RunDLL(ByVal FileName As String, ByVal AppWinStyle As AppWinStyle)

        ' Starts the shell's Open With dialog through rundll32, with the file name appended as
        ' given. Shell returns without waiting for the dialog, and the process id it returns is
        ' not used.
        Shell("rundll32 shell32.dll,OpenAs_RunDLL " & FileName, AppWinStyle)

    End Sub

End Class
End Namespace
