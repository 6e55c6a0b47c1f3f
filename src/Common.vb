''' <summary>
''' Keeps the column layouts for an imported measurement CSV and for two local stores, one of
''' members and one of measurements, and reads and writes those stores as line-encoded files under
''' the user's application-data folder. Each store is always loaded whole. ReadCryptFile decodes
''' every line (Base64, then swap each byte pair back, then split as CSV), takes the first line as
''' column names, and the loaders import the rows into a keyed schema built from the Column fields.
''' Queries run DataTable.Select over that full copy, inserts append one encoded line, and deletes
''' rewrite the whole file through WriteOverCryptFile, which restores a temporary backup if writing
''' fails. Neither writer creates a missing store file, and ReadCsvFile separately loads a plain CSV
''' export, recognising three known header layouts.
''' </summary>
Public Class Common

#Region " メンバー定数 "
    Public Const DEFVERSION As String = "ver 1.2.2"         'デフォルトバージョン情報　 Ver1.2.0 Add Start 2022/07/25
    Public Const MAXMEASURENUM As Long = 999       '最大測定回数
    ''' <summary>
    ''' The ID limits fit together: MAX190IDLENGTH (10) plus TOP190IDNUM (6) gives MAXIDLENGTH (16),
    ''' and TOP190IDNUM equals the length of TOP190ID. A six-character TOP190ID prefix followed by
    ''' ten more characters therefore fills the field exactly.
    ''' </summary>
    Public Const MAXIDLENGTH As Long = 16          'idフィールド最大長
    Public Const MAX190IDLENGTH As Long = 10       'idフィールドの残り桁数
    Public Const TOP190IDNUM As Long = 6           '190番元データidの先頭文字数
    Public Const TOP190ID As String = "000000"     'idの先頭文字列
    Public Const DSPZERO As String = "0"           '表示上のゼロ

    Public Const DEFDSPSUCCESS As String = "確認"      'デフォルト表示メッセージ
    Public Const DEFDSPERROR As String = "エラー"      'デフォルトエラーメッセージ
    Public Const DEFSUCMSG01 As String = "データを登録しました。"
    Public Const DEFERRMSG01 As String = "Get In Shapeのデータが存在しません。"
    Public Const DEFERRMSG02 As String = "読込中のデータのフォーマットが正しくありません。"
    Public Const DEFERRMSG03 As String = "読み込んだファイルにデータが存在しません。"
    Public Const DEFERRMSG04 As String = "登録可能な体組成測定データが存在しません。"
    Public Const DEFERRMSG05 As String = "超過データ削除中にエラーが発生しました。"
    Public Const DEFBTNIMPFOLDER As String = "btnImportFolder"
    Public Const DEFBTNIMPFILE As String = "btnImportFile"
    Public Const DEFBTNEND As String = "btnEnd"

    Public Const DEFGISMEMBERPASS As String = "1"
    Public Const DEFGISBIRTHMD As String = "/01/01"
#End Region

    ''' <summary>
    ''' Both store paths are computed once, when a Common instance is built, by calling GetDataPath
    ''' from the field initializer. An existing instance never sees a later change of folder.
    ''' GetDataPath only uses a property that returns a constant, so running it during field
    ''' initialization does not depend on any other field being ready.
    ''' </summary>
    Public GIMemberFile As String = System.IO.Path.Combine(GetDataPath, "KAIIN.dat")
    Public GIMeasureFile As String = System.IO.Path.Combine(GetDataPath, "SOKUTEI.dat")

#Region " SDデータヘッダカラム "
    ''' <summary>
    ''' Immutable pairing of a zero-based field position (No) with its header text (Name). The
    ''' constructor is Friend, so only this assembly creates layouts. The tables below add columns
    ''' by Name and then reach key columns by No, so each No must equal the column's position in the
    ''' table it describes.
    ''' </summary>
    Public Class Column
        Private PShtNo As Short
        Private PStrName As String
        ReadOnly Property No() As Short
            Get
                Return PShtNo
            End Get
        End Property
        ReadOnly Property Name() As String
            Get
                Return PStrName
            End Get
        End Property
        Friend Sub New(ByVal shtSetNo As Short, ByVal strSetName As String)
            PShtNo = shtSetNo
            PStrName = strSetName
        End Sub
    End Class

    ''' <summary>
    ''' Code page given to Encoding.GetEncoding for every StreamReader and StreamWriter in this
    ''' class; 932 is the Windows Japanese Shift-JIS code page. Encoded store lines are pure Base64
    ''' text, so the code page really matters only on the plain CSV paths (ReadCsvFile and
    ''' IsWriteAddCsvFile), where Japanese header names and values must round-trip. It is Shared, so
    ''' it is usable without an instance.
    ''' </summary>
    Public Shared ReadOnly Property shift_jis As Integer
        Get
            Return 932
        End Get
    End Property

    ''' <summary>
    ''' Header layout of the imported CSV. Name is the exact header text that the header patterns
    ''' below match, and only Name is used by that check. Some positions are held by two entries,
    ''' for example 32 by SDBmrKj and SDBmrKjMC780AN, and 41 by SDGoalFatMass and
    ''' SDGoalFatMassMC780AN. The plain and suffixed entries describe alternative layouts rather
    ''' than two fields in one line.
    ''' </summary>
    Public SDModel As New Column(0, "型番")
    Public SDId As New Column(1, "IDナンバー")
    Public SDStatus As New Column(2, "ステータス")
    Public SDContactCondition As New Column(3, "CC")
    Public SDMDate As New Column(4, "測定日")
    Public SDMTime As New Column(5, "測定時刻")
    Public SDBodyType As New Column(6, "体型")
    Public SDBodyType2 As New Column(7, "体型2")
    Public SDGender As New Column(8, "性別")
    Public SDAge As New Column(9, "年令")
    Public SDHeight As New Column(10, "身長")
    Public SDTare As New Column(11, "着衣量")
    Public SDWeight As New Column(12, "体重")
    Public SDFatPer As New Column(13, "体脂肪率")
    Public SDFatMass As New Column(14, "脂肪量")
    Public SDFfm As New Column(15, "除脂肪量")
    Public SDMuscleMass As New Column(16, "筋肉量")
    Public SDMuscleScore As New Column(17, "全身筋肉スコア")
    Public SDBoneMass As New Column(18, "推定骨量")
    Public SDTbwMass As New Column(19, "体水分量")
    Public SDTbwPer As New Column(20, "体水分率")
    Public SDIcw As New Column(21, "細胞内液")
    Public SDEcw As New Column(22, "細胞外液")
    Public SDEcwPer As New Column(23, "外液比")
    Public SDBmi As New Column(24, "BMI")
    Public SDStdWeight As New Column(25, "標準体重")
    Public SDObesity As New Column(26, "肥満度")
    Public SDStdFatPer As New Column(27, "標準体脂肪率")
    Public SDStdMuscleMass As New Column(28, "標準筋肉量")
    Public SDVfr As New Column(29, "内臓脂肪レベル")
    Public SDLegPoint As New Column(30, "脚点")
    Public SDBmrKc As New Column(31, "基礎代謝量")
    Public SDBmrKj As New Column(32, "基礎代謝量kJ")
    ''' <summary>
    ''' Same header text as SDBmrKc. In a header that contains this text twice, ReadCsvFile renames
    ''' the second occurrence to SDBmrKj.Name so that the DataTable gets distinct column names.
    ''' </summary>
    Public SDBmrKjMC780AN As New Column(32, "基礎代謝量")
    Public SDBmrLevel As New Column(33, "基礎代謝判定")
    Public SDMetaAge As New Column(34, "体内年齢")
    Public SDBalArm As New Column(35, "左右バランス（手）")
    Public SDBalLeg As New Column(36, "左右バランス（足）")
    Public SDProtein As New Column(37, "タンパク質量")
    Public SDAthPoint As New Column(38, "アスリート指数")
    Public SDGoalFatPer As New Column(39, "GS目標体脂肪率")
    Public SDGoalWeight As New Column(40, "GS予測体重")
    Public SDGoalFatMass As New Column(41, "GS予測脂肪量")
    ''' <summary>
    ''' Alternative header text for position 41. All three header patterns accept either this text
    ''' or SDGoalFatMass.Name at that point through an unescaped alternation group.
    ''' </summary>
    Public SDGoalFatMassMC780AN As New Column(41, "GS予測脂肪率")
    Public SDGoalDifFatMass As New Column(42, "GS脂肪量増減量")
    Public SDRlgFatPer As New Column(43, "右足体脂肪率")
    Public SDRlgFatMass As New Column(44, "右足脂肪量")
    Public SDRlgFfm As New Column(45, "右足除脂肪量")
    Public SDRlgMuscleMass As New Column(46, "右足筋肉量")
    Public SDRlgFatScore As New Column(47, "右足体脂肪率スコア")
    Public SDRlgMusScore As New Column(48, "右足筋肉量スコア")
    Public SDLlgFatPer As New Column(49, "左足体脂肪率")
    Public SDLlgFatMass As New Column(50, "左足脂肪量")
    Public SDLlgFfm As New Column(51, "左足除脂肪量")
    Public SDLlgMuscleMass As New Column(52, "左足筋肉量")
    Public SDLlgFatScore As New Column(53, "左足体脂肪率スコア")
    Public SDLlgMusScore As New Column(54, "左足筋肉量スコア")
    Public SDRamFatPer As New Column(55, "右腕体脂肪率")
    Public SDRamFatMass As New Column(56, "右腕脂肪量")
    Public SDRamFfm As New Column(57, "右腕除脂肪量")
    Public SDRamMuscleMass As New Column(58, "右腕筋肉量")
    Public SDRamFatScore As New Column(59, "右腕体脂肪率スコア")
    Public SDRamMusScore As New Column(60, "右腕筋肉量スコア")
    Public SDLamFatPer As New Column(61, "左腕体脂肪率")
    Public SDLamFatMass As New Column(62, "左腕脂肪量")
    Public SDLamFfm As New Column(63, "左腕除脂肪量")
    Public SDLamMuscleMass As New Column(64, "左腕筋肉量")
    Public SDLamFatScore As New Column(65, "左腕体脂肪率スコア")
    Public SDLamMusScore As New Column(66, "左腕筋肉量スコア")
    Public SDTruFatPer As New Column(67, "体幹部体脂肪率")
    Public SDTruFatMass As New Column(68, "体幹部脂肪量")
    Public SDTruFfm As New Column(69, "体幹部除脂肪量")
    Public SDTruMuscleMass As New Column(70, "体幹部筋肉量")
    Public SDTruFatScore As New Column(71, "体幹部体脂肪率スコア")
    Public SDTruMusScore As New Column(72, "体幹部筋肉量スコア")
    ''' <summary>
    ''' From here the impedance block has two numberings. Each plain entry, whose header puts the
    ''' frequency in parentheses, has a suffixed twin with the short header form and a No one
    ''' higher. For example, SDLbdR1 is at 72 and SDLbdR1MC780AN is at 73, and SDBlgX1000 is at 143
    ''' while its twin is at 144.
    ''' </summary>
    Public SDLbdR1 As New Column(72, "左半身R(1kHz)")
    Public SDLbdR1MC780AN As New Column(73, "左半身R1")
    Public SDLbdX1 As New Column(73, "左半身X(1kHz)")
    Public SDLbdX1MC780AN As New Column(74, "左半身X1")
    Public SDLbdR5 As New Column(74, "左半身R(5kHz)")
    Public SDLbdR5MC780AN As New Column(75, "左半身R5")
    Public SDLbdX5 As New Column(75, "左半身X(5kHz)")
    Public SDLbdX5MC780AN As New Column(76, "左半身X5")
    Public SDLbdR50 As New Column(76, "左半身R(50kHz)")
    Public SDLbdR50MC780AN As New Column(77, "左半身R50")
    Public SDLbdX50 As New Column(77, "左半身X(50kHz)")
    Public SDLbdX50MC780AN As New Column(78, "左半身X50")
    Public SDLbdR250 As New Column(78, "左半身R(250kHz)")
    Public SDLbdR250MC780AN As New Column(79, "左半身R250")
    Public SDLbdX250 As New Column(79, "左半身X(250kHz)")
    Public SDLbdX250MC780AN As New Column(80, "左半身X250")
    Public SDLbdR500 As New Column(80, "左半身R(500kHz)")
    Public SDLbdR500MC780AN As New Column(81, "左半身R500")
    Public SDLbdX500 As New Column(81, "左半身X(500kHz)")
    Public SDLbdX500MC780AN As New Column(82, "左半身X500")
    Public SDLbdR1000 As New Column(82, "左半身R(1000kHz)")
    Public SDLbdR1000MC780AN As New Column(83, "左半身R1000")
    Public SDLbdX1000 As New Column(83, "左半身X(1000kHz)")
    Public SDLbdX1000MC780AN As New Column(84, "左半身X1000")
    Public SDRlgR1 As New Column(84, "右足R(1kHz)")
    Public SDRlgR1MC780AN As New Column(85, "右足R1")
    Public SDRlgX1 As New Column(85, "右足X(1kHz)")
    Public SDRlgX1MC780AN As New Column(86, "右足X1")
    Public SDRlgR5 As New Column(86, "右足R(5kHz)")
    Public SDRlgR5MC780AN As New Column(87, "右足R5")
    Public SDRlgX5 As New Column(87, "右足X(5kHz)")
    Public SDRlgX5MC780AN As New Column(88, "右足X5")
    Public SDRlgR50 As New Column(88, "右足R(50kHz)")
    Public SDRlgR50MC780AN As New Column(89, "右足R50")
    Public SDRlgX50 As New Column(89, "右足X(50kHz)")
    Public SDRlgX50MC780AN As New Column(90, "右足X50")
    Public SDRlgR250 As New Column(90, "右足R(250kHz)")
    Public SDRlgR250MC780AN As New Column(91, "右足R250")
    Public SDRlgX250 As New Column(91, "右足X(250kHz)")
    Public SDRlgX250MC780AN As New Column(92, "右足X250")
    Public SDRlgR500 As New Column(92, "右足R(500kHz)")
    Public SDRlgR500MC780AN As New Column(93, "右足R500")
    Public SDRlgX500 As New Column(93, "右足X(500kHz)")
    Public SDRlgX500MC780AN As New Column(94, "右足X500")
    Public SDRlgR1000 As New Column(94, "右足R(1000kHz)")
    Public SDRlgR1000MC780AN As New Column(95, "右足R1000")
    Public SDRlgX1000 As New Column(95, "右足X(1000kHz)")
    Public SDRlgX1000MC780AN As New Column(96, "右足X1000")
    Public SDLlgR1 As New Column(96, "左足R(1kHz)")
    Public SDLlgR1MC780AN As New Column(97, "左足R1")
    Public SDLlgX1 As New Column(97, "左足X(1kHz)")
    Public SDLlgX1MC780AN As New Column(98, "左足X1")
    Public SDLlgR5 As New Column(98, "左足R(5kHz)")
    Public SDLlgR5MC780AN As New Column(99, "左足R5")
    Public SDLlgX5 As New Column(99, "左足X(5kHz)")
    Public SDLlgX5MC780AN As New Column(100, "左足X5")
    Public SDLlgR50 As New Column(100, "左足R(50kHz)")
    Public SDLlgR50MC780AN As New Column(101, "左足R50")
    Public SDLlgX50 As New Column(101, "左足X(50kHz)")
    Public SDLlgX50MC780AN As New Column(102, "左足X50")
    Public SDLlgR250 As New Column(102, "左足R(250kHz)")
    Public SDLlgR250MC780AN As New Column(103, "左足R250")
    Public SDLlgX250 As New Column(103, "左足X(250kHz)")
    Public SDLlgX250MC780AN As New Column(104, "左足X250")
    Public SDLlgR500 As New Column(104, "左足R(500kHz)")
    Public SDLlgR500MC780AN As New Column(105, "左足R500")
    Public SDLlgX500 As New Column(105, "左足X(500kHz)")
    Public SDLlgX500MC780AN As New Column(106, "左足X500")
    Public SDLlgR1000 As New Column(106, "左足R(1000kHz)")
    Public SDLlgR1000MC780AN As New Column(107, "左足R1000")
    Public SDLlgX1000 As New Column(107, "左足X(1000kHz)")
    Public SDLlgX1000MC780AN As New Column(108, "左足X1000")
    Public SDRamR1 As New Column(108, "右腕R(1kHz)")
    Public SDRamR1MC780AN As New Column(109, "右腕R1")
    Public SDRamX1 As New Column(109, "右腕X(1kHz)")
    Public SDRamX1MC780AN As New Column(110, "右腕X1")
    Public SDRamR5 As New Column(110, "右腕R(5kHz)")
    Public SDRamR5MC780AN As New Column(111, "右腕R5")
    Public SDRamX5 As New Column(111, "右腕X(5kHz)")
    Public SDRamX5MC780AN As New Column(112, "右腕X5")
    Public SDRamR50 As New Column(112, "右腕R(50kHz)")
    Public SDRamR50MC780AN As New Column(113, "右腕R50")
    Public SDRamX50 As New Column(113, "右腕X(50kHz)")
    Public SDRamX50MC780AN As New Column(114, "右腕X50")
    Public SDRamR250 As New Column(114, "右腕R(250kHz)")
    Public SDRamR250MC780AN As New Column(115, "右腕R250")
    Public SDRamX250 As New Column(115, "右腕X(250kHz)")
    Public SDRamX250MC780AN As New Column(116, "右腕X250")
    Public SDRamR500 As New Column(116, "右腕R(500kHz)")
    Public SDRamR500MC780AN As New Column(117, "右腕R500")
    Public SDRamX500 As New Column(117, "右腕X(500kHz)")
    Public SDRamX500MC780AN As New Column(118, "右腕X500")
    Public SDRamR1000 As New Column(118, "右腕R(1000kHz)")
    Public SDRamR1000MC780AN As New Column(119, "右腕R1000")
    Public SDRamX1000 As New Column(119, "右腕X(1000kHz)")
    Public SDRamX1000MC780AN As New Column(120, "右腕X1000")
    Public SDLamR1 As New Column(120, "左腕R(1kHz)")
    Public SDLamR1MC780AN As New Column(121, "左腕R1")
    Public SDLamX1 As New Column(121, "左腕X(1kHz)")
    Public SDLamX1MC780AN As New Column(122, "左腕X1")
    Public SDLamR5 As New Column(122, "左腕R(5kHz)")
    Public SDLamR5MC780AN As New Column(123, "左腕R5")
    Public SDLamX5 As New Column(123, "左腕X(5kHz)")
    Public SDLamX5MC780AN As New Column(124, "左腕X5")
    Public SDLamR50 As New Column(124, "左腕R(50kHz)")
    Public SDLamR50MC780AN As New Column(125, "左腕R50")
    Public SDLamX50 As New Column(125, "左腕X(50kHz)")
    Public SDLamX50MC780AN As New Column(126, "左腕X50")
    Public SDLamR250 As New Column(126, "左腕R(250kHz)")
    Public SDLamR250MC780AN As New Column(127, "左腕R250")
    Public SDLamX250 As New Column(127, "左腕X(250kHz)")
    Public SDLamX250MC780AN As New Column(128, "左腕X250")
    Public SDLamR500 As New Column(128, "左腕R(500kHz)")
    Public SDLamR500MC780AN As New Column(129, "左腕R500")
    Public SDLamX500 As New Column(129, "左腕X(500kHz)")
    Public SDLamX500MC780AN As New Column(130, "左腕X500")
    Public SDLamR1000 As New Column(130, "左腕R(1000kHz)")
    Public SDLamR1000MC780AN As New Column(131, "左腕R1000")
    Public SDLamX1000 As New Column(131, "左腕X(1000kHz)")
    Public SDLamX1000MC780AN As New Column(132, "左腕X1000")
    Public SDBlgR1 As New Column(132, "両足R(1kHz)")
    Public SDBlgR1MC780AN As New Column(133, "両足R1")
    Public SDBlgX1 As New Column(133, "両足X(1kHz)")
    Public SDBlgX1MC780AN As New Column(134, "両足X1")
    Public SDBlgR5 As New Column(134, "両足R(5kHz)")
    Public SDBlgR5MC780AN As New Column(135, "両足R5")
    Public SDBlgX5 As New Column(135, "両足X(5kHz)")
    Public SDBlgX5MC780AN As New Column(136, "両足X5")
    Public SDBlgR50 As New Column(136, "両足R(50kHz)")
    Public SDBlgR50MC780AN As New Column(137, "両足R50")
    Public SDBlgX50 As New Column(137, "両足X(50kHz)")
    Public SDBlgX50MC780AN As New Column(138, "両足X50")
    Public SDBlgR250 As New Column(138, "両足R(250kHz)")
    Public SDBlgR250MC780AN As New Column(139, "両足R250")
    Public SDBlgX250 As New Column(139, "両足X(250kHz)")
    Public SDBlgX250MC780AN As New Column(140, "両足X250")
    Public SDBlgR500 As New Column(140, "両足R(500kHz)")
    Public SDBlgR500MC780AN As New Column(141, "両足R500")
    Public SDBlgX500 As New Column(141, "両足X(500kHz)")
    Public SDBlgX500MC780AN As New Column(142, "両足X500")
    Public SDBlgR1000 As New Column(142, "両足R(1000kHz)")
    Public SDBlgR1000MC780AN As New Column(143, "両足R1000")
    Public SDBlgX1000MC780AN As New Column(144, "両足X1000")
    Public SDBlgX1000 As New Column(143, "両足X(1000kHz)")
    ''' <summary>
    ''' The right-half-body values appear only in the two suffixed header patterns. They continue
    ''' the suffixed numbering after SDBlgX1000MC780AN (144), running from 145 to 156.
    ''' </summary>
    Public SDRbdR1 As New Column(145, "右半身R1")
    Public SDRbdX1 As New Column(146, "右半身X1")
    Public SDRbdR5 As New Column(147, "右半身R5")
    Public SDRbdX5 As New Column(148, "右半身X5")
    Public SDRbdR50 As New Column(149, "右半身R50")
    Public SDRbdX50 As New Column(150, "右半身X50")
    Public SDRbdR250 As New Column(151, "右半身R250")
    Public SDRbdX250 As New Column(152, "右半身X250")
    Public SDRbdR500 As New Column(153, "右半身R500")
    Public SDRbdX500 As New Column(154, "右半身X500")
    Public SDRbdR1000 As New Column(155, "右半身R1000")
    Public SDRbdX1000 As New Column(156, "右半身X1000")
    ''' <summary>
    ''' Phase entries again come in pairs. The plain set continues the plain numbering (144 to 149),
    ''' while the suffixed set follows the right-half-body block (157 to 162). SDRbdPhase at 163 has
    ''' no plain twin.
    ''' </summary>
    Public SDLbdPhase As New Column(144, "位相差(左半身)")
    Public SDLbdPhaseMC780AN As New Column(157, "位相差-左半身")
    Public SDRlgPhase As New Column(145, "位相差(右足)")
    Public SDRlgPhaseMC780AN As New Column(158, "位相差-右足")
    Public SDLlgPhase As New Column(146, "位相差(左足)")
    Public SDLlgPhaseMC780AN As New Column(159, "位相差-左足")
    Public SDRamPhase As New Column(147, "位相差(右腕)")
    Public SDRamPhaseMC780AN As New Column(160, "位相差-右腕")
    Public SDLamPhase As New Column(148, "位相差(左腕)")
    Public SDLamPhaseMC780AN As New Column(161, "位相差-左腕")
    Public SDBlgPhase As New Column(149, "位相差(両足)")
    Public SDBlgPhaseMC780AN As New Column(162, "位相差-両足")
    Public SDRbdPhase As New Column(163, "位相差-右半身")
    ''' <summary>
    ''' These four ratios and SDAdroitnessScore appear only in the second and third header patterns,
    ''' not in the first.
    ''' </summary>
    Public SDSarcopeniaObesityZenshinKinnikuRyoDivSquareH As New Column(164, "MM-H2")
    Public SDSarcopeniaObesityZenshinKinnikuRyoDivTaijyu As New Column(165, "MM-BW")
    Public SDSarcopeniaObesityShishiKinnikuRyoDivSquareH As New Column(166, "ASM-H2")
    Public SDSarcopeniaObesityShishiKinnikuRyoDivTaijyu As New Column(167, "ASM-BW")
    Public SDAdroitnessScore As New Column(168, "ALM")
    ''' <summary>
    ''' The tail from SDCheckSum (169) to SDDummy5 (176) closes all three header patterns in the
    ''' same order.
    ''' </summary>
    Public SDCheckSum As New Column(169, "チェックサム")
    Public SDUserName As New Column(170, "ユーザー名")
    Public SDGsOn As New Column(171, "GS機能")
    Public SDDummy1 As New Column(172, "ダミー1")
    Public SDDummy2 As New Column(173, "ダミー2")
    Public SDDummy3 As New Column(174, "ダミー3")
    Public SDDummy4 As New Column(175, "ダミー4")
    Public SDDummy5 As New Column(176, "ダミー5")
    ''' <summary>
    ''' Field count of the fullest layout: positions 0 through 176 give 177. ReadCsvFile reports
    ''' this count, instead of the header's own field count, whenever the header matches one of the
    ''' known patterns.
    ''' </summary>
    Public Const SDClmCount As Long = 177
#End Region

#Region " Get In Shapeカラム会員ビュー "
    ''' <summary>
    ''' Column layout of the member store. CreateMemberData adds these columns in this exact order
    ''' and then picks the key column by GMId.No (0), so each No must stay equal to its order of
    ''' addition.
    ''' </summary>
    Public GMId As New Column(0, "会員ID")
    Public GMName As New Column(1, "名前")
    Public GMKana As New Column(2, "ｶﾅ名")
    Public GMPass As New Column(3, "パスワード")
    Public GMBirthday As New Column(4, "生年月日")
    Public GMGender As New Column(5, "性別")
    Public GMBodyType As New Column(6, "体型")
    Public GMHeight As New Column(7, "身長")
    Public GMChildBirth As New Column(8, "出産(予定)日")
    Public GMPregWeight As New Column(9, "妊娠前体重")
    Public GMAddDate As New Column(10, "初回登録日")
    Public GMAddTime As New Column(11, "初回登録時刻")
    Public GMUpDate As New Column(12, "最終登録日")
    Public GMUpTime As New Column(13, "最終登録時刻")
    ''' <summary>
    ''' Positions 0 through 13, hence 14, matching the number of columns CreateMemberData adds.
    ''' </summary>
    Public Const GMClmCount As Long = 14
#End Region

#Region " Get In Shapeカラム測定値ビュー "
    ''' <summary>
    ''' Column layout of the measurement store, used by CreateMeasureTable. The composite key is
    ''' taken from the columns at GIId.No, GIMDate.No and GIMTime.No (1, 3 and 4), so inserting a
    ''' column ahead of them without renumbering would key the table on the wrong fields.
    ''' </summary>
    Public GIModel As New Column(0, "型番")
    Public GIId As New Column(1, "会員ID")
    Public GIStatus As New Column(2, "ステータス")
    Public GIMDate As New Column(3, "測定日")
    Public GIMTime As New Column(4, "測定時刻")
    Public GIBodyType As New Column(5, "体型")
    Public GIGender As New Column(6, "性別")
    Public GIAge As New Column(7, "年令")
    Public GIHeight As New Column(8, "身長")
    Public GITare As New Column(9, "着衣量")
    Public GIWeight As New Column(10, "体重")
    Public GIFatPer As New Column(11, "体脂肪率")
    Public GIFatMass As New Column(12, "脂肪量")
    Public GIFfm As New Column(13, "除脂肪量")
    Public GIMuscleMass As New Column(14, "筋肉量")
    Public GIMuscleScore As New Column(15, "全身筋肉スコア")
    Public GIBoneMass As New Column(16, "推定骨量")
    Public GITbwMass As New Column(17, "体水分量")
    Public GIIcw As New Column(18, "細胞内液")
    Public GIEcw As New Column(19, "細胞外液")
    Public GIBmi As New Column(20, "BMI")
    Public GIStdWeight As New Column(21, "標準体重")
    Public GIObesity As New Column(22, "肥満度")
    Public GIVfr As New Column(23, "内臓脂肪レベル")
    Public GILegPoint As New Column(24, "脚点")
    Public GIBmrKcal As New Column(25, "基礎代謝量")
    Public GIBmrLevel As New Column(26, "基礎代謝判定")
    Public GIRohrer As New Column(27, "ローレル指数")
    Public GIBirthDate As New Column(28, "出産(予定)日")
    Public GIAddWeight As New Column(29, "体重増加量")
    Public GIChildWeight As New Column(30, "胎児体重")
    Public GIPregBmi As New Column(31, "妊娠前BMI")
    Public GIBwFat As New Column(32, "水分脂肪比")
    Public GIRlgFatPer As New Column(33, "右足－体脂肪率")
    Public GIRlgFatMass As New Column(34, "右足－脂肪量")
    Public GIRlgFfm As New Column(35, "右足－除脂肪量")
    Public GIRlgMuscleMass As New Column(36, "右足－筋肉量")
    Public GIRlgFatScore As New Column(37, "右足－体脂肪率スコア")
    Public GIRlgMusScore As New Column(38, "右足－筋肉量スコア")
    Public GILlgFatPer As New Column(39, "左足－体脂肪率")
    Public GILlgFatMass As New Column(40, "左足－脂肪量")
    Public GILlgFfm As New Column(41, "左足－除脂肪量")
    Public GILlgMuscleMass As New Column(42, "左足－筋肉量")
    Public GILlgFatScore As New Column(43, "左足－体脂肪率スコア")
    Public GILlgMusScore As New Column(44, "左足－筋肉量スコア")
    Public GIRamFatPer As New Column(45, "右腕－体脂肪率")
    Public GIRamFatMass As New Column(46, "右腕－脂肪量")
    Public GIRamFfm As New Column(47, "右腕－除脂肪量")
    Public GIRamMuscleMass As New Column(48, "右腕－筋肉量")
    Public GIRamFatScore As New Column(49, "右腕－体脂肪率スコア")
    Public GIRamMusScore As New Column(50, "右腕－筋肉量スコア")
    Public GILamFatPer As New Column(51, "左腕－体脂肪率")
    Public GILamFatMass As New Column(52, "左腕－脂肪量")
    Public GILamFfm As New Column(53, "左腕－除脂肪量")
    Public GILamMuscleMass As New Column(54, "左腕－筋肉量")
    Public GILamFatScore As New Column(55, "左腕－体脂肪率スコア")
    Public GILamMusScore As New Column(56, "左腕－筋肉量スコア")
    Public GITruFatPer As New Column(57, "体幹部－体脂肪率")
    Public GITruFatMass As New Column(58, "体幹部－脂肪量")
    Public GITruFfm As New Column(59, "体幹部－除脂肪量")
    Public GITruMuscleMass As New Column(60, "体幹部－筋肉量")
    Public GITruFatScore As New Column(61, "体幹部－体脂肪率スコア")
    Public GITruMusScore As New Column(62, "体幹部－筋肉量スコア")
    Public GILbdR5 As New Column(63, "左半身－R(5kHz)")
    Public GILbdX5 As New Column(64, "左半身－X(5kHz)")
    Public GILbdR50 As New Column(65, "左半身－R(50kHz)")
    Public GILbdX50 As New Column(66, "左半身－X(50kHz)")
    Public GILbdR250 As New Column(67, "左半身－R(250kHz)")
    Public GILbdX250 As New Column(68, "左半身－X(250kHz)")
    Public GILbdR500 As New Column(69, "左半身－R(500kHz)")
    Public GILbdX500 As New Column(70, "左半身－X(500kHz)")
    Public GIRlgR5 As New Column(71, "右足－R(5kHz)")
    Public GIRlgX5 As New Column(72, "右足－X(5kHz)")
    Public GIRlgR50 As New Column(73, "右足－R(50kHz)")
    Public GIRlgX50 As New Column(74, "右足－X(50kHz)")
    Public GIRlgR250 As New Column(75, "右足－R(250kHz)")
    Public GIRlgX250 As New Column(76, "右足－X(250kHz)")
    Public GIRlgR500 As New Column(77, "右足－R(500kHz)")
    Public GIRlgX500 As New Column(78, "右足－X(500kHz)")
    Public GILlgR5 As New Column(79, "左足－R(5kHz)")
    Public GILlgX5 As New Column(80, "左足－X(5kHz)")
    Public GILlgR50 As New Column(81, "左足－R(50kHz)")
    Public GILlgX50 As New Column(82, "左足－X(50kHz)")
    Public GILlgR250 As New Column(83, "左足－R(250kHz)")
    Public GILlgX250 As New Column(84, "左足－X(250kHz)")
    Public GILlgR500 As New Column(85, "左足－R(500kHz)")
    Public GILlgX500 As New Column(86, "左足－X(500kHz)")
    Public GIRamR5 As New Column(87, "右腕－R(5kHz)")
    Public GIRamX5 As New Column(88, "右腕－X(5kHz)")
    Public GIRamR50 As New Column(89, "右腕－R(50kHz)")
    Public GIRamX50 As New Column(90, "右腕－X(50kHz)")
    Public GIRamR250 As New Column(91, "右腕－R(250kHz)")
    Public GIRamX250 As New Column(92, "右腕－X(250kHz)")
    Public GIRamR500 As New Column(93, "右腕－R(500kHz)")
    Public GIRamX500 As New Column(94, "右腕－X(500kHz)")
    Public GILamR5 As New Column(95, "左腕－R(5kHz)")
    Public GILamX5 As New Column(96, "左腕－X(5kHz)")
    Public GILamR50 As New Column(97, "左腕－R(50kHz)")
    Public GILamX50 As New Column(98, "左腕－X(50kHz)")
    Public GILamR250 As New Column(99, "左腕－R(250kHz)")
    Public GILamX250 As New Column(100, "左腕－X(250kHz)")
    Public GILamR500 As New Column(101, "左腕－R(500kHz)")
    Public GILamX500 As New Column(102, "左腕－X(500kHz)")
    Public GIBlgR5 As New Column(103, "両足－R(5kHz)")
    Public GIBlgX5 As New Column(104, "両足－X(5kHz)")
    Public GIBlgR50 As New Column(105, "両足－R(50kHz)")
    Public GIBlgX50 As New Column(106, "両足－X(50kHz)")
    Public GIBlgR250 As New Column(107, "両足－R(250kHz)")
    Public GIBlgX250 As New Column(108, "両足－X(250kHz)")
    Public GIBlgR500 As New Column(109, "両足－R(500kHz)")
    Public GIBlgX500 As New Column(110, "両足－X(500kHz)")
    ''' <summary>
    ''' The store's order differs from the CSV layout above. For example, the checksum is at 111
    ''' here but at 169 in the CSV layout, so positions from one layout do not carry over to the
    ''' other.
    ''' </summary>
    Public GIChecksum As New Column(111, "チェックサム")
    Public GIBloodMax As New Column(112, "最高血圧")
    Public GIBloodMin As New Column(113, "最低血圧")
    Public GIPulse As New Column(114, "脈拍数")
    Public GIWaist As New Column(115, "ウェスト")
    Public GIHip As New Column(116, "ヒップ")
    Public GIDummy1 As New Column(117, "Dummy1")
    Public GIDummy2 As New Column(118, "Dummy2")
    Public GIDummy3 As New Column(119, "Dummy3")
    Public GIDummy4 As New Column(120, "Dummy4")
    Public GIDummy5 As New Column(121, "Dummy5")
    Public GIDummy6 As New Column(122, "Dummy6")
    Public GIDummy7 As New Column(123, "Dummy7")
    Public GIDummy8 As New Column(124, "Dummy8")
    Public GITbwPer As New Column(125, "体水分率")
    Public GIStdFatPer As New Column(126, "標準体脂肪率")
    Public GIStdMuscleMass As New Column(127, "標準筋肉量")
    Public GIBalArm As New Column(128, "左右バランス（手）")
    Public GIBalLeg As New Column(129, "左右バランス（足）")
    Public GIAthPoint As New Column(130, "アスリート指数")
    Public GIGoalFatPer As New Column(131, "GS目標体脂肪率")
    Public GIGoalWeight As New Column(132, "GS予想体重")
    Public GIGoalFatMass As New Column(133, "GS予想脂肪量")
    Public GIGoalDifFatMass As New Column(134, "GS脂肪量増減量")
    Public GILbdR1 As New Column(135, "左半身－R(1kHz)")
    Public GILbdX1 As New Column(136, "左半身－X(1kHz)")
    Public GILbdR1000 As New Column(137, "左半身－R(1000kHz)")
    Public GILbdX1000 As New Column(138, "左半身－X(1000kHz)")
    Public GIRlgR1 As New Column(139, "右足－R(1kHz)")
    Public GIRlgX1 As New Column(140, "右足－X(1kHz)")
    Public GIRlgR1000 As New Column(141, "右足－R(1000kHz)")
    Public GIRlgX1000 As New Column(142, "右足－X(1000kHz)")
    Public GILlgR1 As New Column(143, "左足－R(1kHz)")
    Public GILlgX1 As New Column(144, "左足－X(1kHz)")
    Public GILlgR1000 As New Column(145, "左足－R(1000kHz)")
    Public GILlgX1000 As New Column(146, "左足－X(1000kHz)")
    Public GIRamR1 As New Column(147, "右腕－R(1kHz)")
    Public GIRamX1 As New Column(148, "右腕－X(1kHz)")
    Public GIRamR1000 As New Column(149, "右腕－R(1000kHz)")
    Public GIRamX1000 As New Column(150, "右腕－X(1000kHz)")
    Public GILamR1 As New Column(151, "左腕－R(1kHz)")
    Public GILamX1 As New Column(152, "左腕－X(1kHz)")
    Public GILamR1000 As New Column(153, "左腕－R(1000kHz)")
    Public GILamX1000 As New Column(154, "左腕－X(1000kHz)")
    Public GIBlgR1 As New Column(155, "両足－R(1kHz)")
    Public GIBlgX1 As New Column(156, "両足－X(1kHz)")
    Public GIBlgR1000 As New Column(157, "両足－R(1000kHz)")
    Public GIBlgX1000 As New Column(158, "両足－X(1000kHz)")
    Public GILbdPhase As New Column(159, "位相差－左半身(50kHz)")
    Public GIRlgPhase As New Column(160, "位相差－右足(50kHz)")
    Public GILlgPhase As New Column(161, "位相差－左足(50kHz)")
    Public GIRamPhase As New Column(162, "位相差－右腕(50kHz)")
    Public GILamPhase As New Column(163, "位相差－左腕(50kHz)")
    Public GIBlgPhase As New Column(164, "位相差－両足(50kHz)")
    Public GISokuteiLongDate As New Column(165, "測定日（長い形式）")
    Public GISarcopeniaObesityZenshinKinnikuRyoDivSquareH As New Column(166, "サルコペニア肥満－MM/H^2")
    Public GISarcopeniaObesityZenshinKinnikuRyoDivTaijyu As New Column(167, "サルコペニア肥満－MM/BW")
    Public GISarcopeniaObesityShishiKinnikuRyoDivSquareH As New Column(168, "サルコペニア肥満－ASM/H^2")
    Public GISarcopeniaObesityShishiKinnikuRyoDivTaijyu As New Column(169, "サルコペニア肥満－ASM/BW")
    Public GIContactCondition As New Column(170, "接触状態")
    Public GIBamR1 As New Column(171, "両手-R(1kHz)")
    Public GIBamX1 As New Column(172, "両手-X(1kHz)")
    Public GIBamR5 As New Column(173, "両手-R(5kHz)")
    Public GIBamX5 As New Column(174, "両手-X(5kHz)")
    Public GIBamR50 As New Column(175, "両手-R(50kHz)")
    Public GIBamX50 As New Column(176, "両手-X(50kHz)")
    Public GIBamR250 As New Column(177, "両手-R(250kHz)")
    Public GIBamX250 As New Column(178, "両手-X(250kHz)")
    Public GIBamR500 As New Column(179, "両手-R(500kHz)")
    Public GIBamX500 As New Column(180, "両手-X(500kHz)")
    Public GIBamR1000 As New Column(181, "両手-R(1000kHz)")
    Public GIBamX1000 As New Column(182, "両手-X(1000kHz)")
    Public GIRbdR1 As New Column(183, "右半身-R(1kHz)")
    Public GIRbdX1 As New Column(184, "右半身-X(1kHz)")
    Public GIRbdR5 As New Column(185, "右半身-R(5kHz)")
    Public GIRbdX5 As New Column(186, "右半身-X(5kHz)")
    Public GIRbdR50 As New Column(187, "右半身-R(50kHz)")
    Public GIRbdX50 As New Column(188, "右半身-X(50kHz)")
    Public GIRbdR250 As New Column(189, "右半身-R(250kHz)")
    Public GIRbdX250 As New Column(190, "右半身-X(250kHz)")
    Public GIRbdR500 As New Column(191, "右半身-R(500kHz)")
    Public GIRbdX500 As New Column(192, "右半身-X(500kHz)")
    Public GIRbdR1000 As New Column(193, "右半身-R(1000kHz)")
    Public GIRbdX1000 As New Column(194, "右半身-X(1000kHz)")
    Public GIBamPhase As New Column(195, "位相差-両手(50kHz)")
    Public GIRbdPhase As New Column(196, "位相差-右半身(50kHz)")
    Public GIAdroitnessScore As New Column(197, "四肢骨格筋量")                                            'Ver1.2.2 Add
    Public GIEcwPer As New Column(198, "細胞外液比")
    Public GIProtein As New Column(199, "タンパク質など")
    Public GIBodyType2 As New Column(200, "体型2")
    ''' <summary>
    ''' Positions 0 through 200, hence 201, equal to the number of columns CreateMeasureTable adds.
    ''' </summary>
    Public Const GIClmCount As Long = 201                                                                 '項目増加によるカラム数修正 2020/11/28 Add
#End Region

    ''' <summary>
    ''' Name of the subfolder that holds both store files; GetDataPath appends it to the application
    ''' folder.
    ''' </summary>
    Public ReadOnly Property DataFolderName() As String
        Get
            Return "DATA"
        End Get
    End Property

    '*************************************************************************************************
    ' 関数名:		GetAppPath
    ' 機能概要:	Get In Shapeのアプリケーションが格納されるフォルダの取得
    ' 戻り値:   	正常時 : フォルダパス
    '           	異常時 : 空文字
    ' 備考:		なし
    '*************************************************************************************************
    Public Function GetAppPath() As String
        ' Builds the path from the current user's roaming ApplicationData folder plus two fixed
        ' subfolder names. It returns this combined path in every case, whether or not the folder
        ' exists, and nothing here creates the folder.
        Dim appPath As String = Nothing
        appPath = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), System.IO.Path.Combine("BRARAVIA", "Get In Shape"))
        Return appPath
    End Function

    '*************************************************************************************************
    ' 関数名:		GetDataPath
    ' 機能概要:	Get In Shapeのデータが保存されているフォルダの取得
    ' 戻り値:   	正常時 : フォルダパス
    '           	異常時 : 空文字
    ' 備考:		なし
    '*************************************************************************************************
    Public Function GetDataPath() As String
        Dim dataPath As String = Nothing
        ' Appends DataFolderName to GetAppPath. GIMemberFile and GIMeasureFile are both built on
        ' this path.
        dataPath = System.IO.Path.Combine(GetAppPath, DataFolderName)
        Return dataPath
    End Function

    ''' <summary>
    ''' True only when both store files exist. WriteAddCryptFile and WriteOverCryptFile return False
    ''' without writing when their target is missing, so this is the check to make before inserts or
    ''' deletes.
    ''' </summary>
    Public Function isExistGisFile() As Boolean
        Dim ret As Boolean = False
        If (System.IO.File.Exists(GIMeasureFile) AndAlso System.IO.File.Exists(GIMemberFile)) Then
            ret = True
        End If
        Return ret
    End Function

    '*************************************************************************************************
    ' システムファイルから会員データテーブルを作成する
    '*************************************************************************************************
#Region " 会員ビュー サブルーチン "
    ''' <summary>
    ''' 会員データテーブル生成
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateMemberData() As DataTable
        ' Builds the member table with a fixed all-String schema and an ID primary key, then
        ' copies in every row read from the member file. Rows are imported rather than used from
        ' the file table directly so that the result carries the key that Find needs and the
        ' case-sensitive setting that Select and Find honour. If the file is missing,
        ' ReadCryptFile returns an empty table and the result is an empty keyed table.
        Dim dtbMember As New DataTable
        Dim dtbFromFile As New DataTable

        '会員ファイル生成（フィールドを作成しスキーマを生成しておく）
        dtbMember.CaseSensitive = True
        ' CaseSensitive is set just above, so IDs differing only in letter case are distinct keys.
        ' All columns are String, so filters and sorts on height or dates compare text rather than
        ' numbers.
        dtbMember.Columns.Add(GMId.Name, Type.GetType("System.String"))
        dtbMember.Columns.Add(GMName.Name, Type.GetType("System.String"))
        dtbMember.Columns.Add(GMKana.Name, Type.GetType("System.String"))
        dtbMember.Columns.Add(GMPass.Name, Type.GetType("System.String"))
        dtbMember.Columns.Add(GMBirthday.Name, Type.GetType("System.String"))
        dtbMember.Columns.Add(GMGender.Name, Type.GetType("System.String"))
        dtbMember.Columns.Add(GMBodyType.Name, Type.GetType("System.String"))
        dtbMember.Columns.Add(GMHeight.Name, Type.GetType("System.String"))
        dtbMember.Columns.Add(GMChildBirth.Name, Type.GetType("System.String"))
        dtbMember.Columns.Add(GMPregWeight.Name, Type.GetType("System.String"))
        dtbMember.Columns.Add(GMAddDate.Name, Type.GetType("System.String"))
        dtbMember.Columns.Add(GMAddTime.Name, Type.GetType("System.String"))
        dtbMember.Columns.Add(GMUpDate.Name, Type.GetType("System.String"))
        dtbMember.Columns.Add(GMUpTime.Name, Type.GetType("System.String"))
        ' The key column is fetched by position GMId.No, which is valid only because GMId was
        ' added first.
        dtbMember.PrimaryKey = New DataColumn() {dtbMember.Columns(GMId.No)}

        'ファイル読み込み
        dtbFromFile = ReadCryptFile(GIMemberFile)

        ' DoEvents lets the UI process messages once per row during a long load. Event handlers
        ' can therefore run in the middle of this loop and must not rely on the table being
        ' complete.
        For Each drwMember As DataRow In dtbFromFile.Rows
            System.Windows.Forms.Application.DoEvents()
            ' ImportRow copies values into columns with the same name. Schema columns absent from
            ' the file's header stay DBNull, and file columns with no matching schema column are
            ' ignored.
            dtbMember.ImportRow(drwMember)
        Next
        Return dtbMember

    End Function

    ''' <summary>
    ''' システムファイルから選択された会員データを返す
    ''' </summary>
    ''' <param name="strSelectSql">検索条件</param>
    ''' <returns>会員データ</returns>
    ''' <remarks></remarks>
    Public Function GetMemberData(ByVal strSelectSql As String, Optional ByVal strOrderSql As String = "") As DataTable
        ' Reloads the whole member file on every call. It filters the result with a
        ' DataTable.Select expression such as 会員ID = 'A001' plus an optional sort string, and
        ' returns the matches in a fresh table with the same schema and key. An empty filter
        ' returns all rows, and a malformed expression or unknown column name makes Select throw.
        ' Callers must double any single quotes in literal values, as DeleteMeasure does.
        Dim drwResult() As DataRow
        Dim dtbSelectData As New DataTable
        Dim dtbMasterData As New DataTable

        dtbSelectData = New DataTable
        dtbMasterData = CreateMemberData()

        '会員データ選択取得
        drwResult = dtbMasterData.Select(strSelectSql, strOrderSql)

        ' Clone copies the columns and primary key but no rows, so the result starts empty and
        ' holds only the selected matches.
        dtbSelectData = dtbMasterData.Clone

        For Each drwMemberData As DataRow In drwResult
            System.Windows.Forms.Application.DoEvents()
            dtbSelectData.ImportRow(drwMemberData)
        Next
        Return dtbSelectData

    End Function

    ''' <summary>
    ''' システムファイルに会員データを登録する
    ''' </summary>
    ''' <param name="drwData">登録データ</param>
    ''' <returns>処理可否</returns>
    ''' <remarks></remarks>
    Public Function InsertMember(ByVal drwData As DataRow) As Boolean

        ' Appends the row as one encoded line. No duplicate-key or header check is made here, so
        ' the row must already follow the member column order and hold a new ID.
        Return WriteAddCryptFile(drwData, GIMemberFile)

    End Function


    ''' <summary>
    ''' Loads the full member table, finds the row by its ID, deletes it, and rewrites the file from
    ''' the remaining rows. Measurement rows for that member are not touched here;
    ''' DeleteMeasure(String) removes those separately.
    ''' </summary>
    Public Function DeleteMember(ByVal strDeleteID As String) As Boolean
        Dim dtbMember As New DataTable
        Dim drwDelete As DataRow
        dtbMember = CreateMemberData()

        ' Find uses the primary key set in CreateMemberData and matches the ID exactly, including
        ' letter case.
        drwDelete = dtbMember.Rows.Find(strDeleteID)
        drwDelete.Delete()

        ' The whole file, header included, is regenerated from the in-memory table. The stored
        ' header therefore takes the GM column order and names even if the old file listed columns
        ' differently.
        Return WriteOverCryptFile(dtbMember, GIMemberFile)
    End Function

#End Region

    '*************************************************************************************************
    ' システムファイルから測定値テーブルを作成する
    '*************************************************************************************************
#Region " 測定値ビュー サブルーチン "
    ''' <summary>
    ''' 測定値データ テーブルスキーマ作成
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreateMeasureTable() As DataTable
        ' Builds an empty, all-String schema for the measurement store in GI order. It keys the
        ' schema on member ID, measurement date and measurement time together, so one member may
        ' have many rows but not two with the same date and time. Being public, this shape is also
        ' available outside the loaders.
        Dim dtbSokutei As New DataTable

        '測定値ファイル生成（フィールドを作成しスキーマを生成しておく）
        dtbSokutei.CaseSensitive = True
        ' Every column is String, so values keep their file text exactly and filtering and sorting
        ' are textual. For example, '10' sorts before '9'.
        dtbSokutei.Columns.Add(GIModel.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIId.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIStatus.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIMDate.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIMTime.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIBodyType.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIGender.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIAge.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIHeight.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GITare.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIWeight.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIFatPer.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIFatMass.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIFfm.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIMuscleMass.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIMuscleScore.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIBoneMass.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GITbwMass.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIIcw.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIEcw.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIBmi.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIStdWeight.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIObesity.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIVfr.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GILegPoint.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIBmrKcal.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIBmrLevel.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIRohrer.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIBirthDate.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIAddWeight.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIChildWeight.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIPregBmi.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIBwFat.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIRlgFatPer.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIRlgFatMass.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIRlgFfm.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIRlgMuscleMass.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIRlgFatScore.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIRlgMusScore.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GILlgFatPer.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GILlgFatMass.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GILlgFfm.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GILlgMuscleMass.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GILlgFatScore.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GILlgMusScore.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIRamFatPer.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIRamFatMass.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIRamFfm.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIRamMuscleMass.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIRamFatScore.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIRamMusScore.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GILamFatPer.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GILamFatMass.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GILamFfm.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GILamMuscleMass.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GILamFatScore.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GILamMusScore.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GITruFatPer.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GITruFatMass.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GITruFfm.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GITruMuscleMass.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GITruFatScore.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GITruMusScore.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GILbdR5.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GILbdX5.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GILbdR50.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GILbdX50.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GILbdR250.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GILbdX250.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GILbdR500.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GILbdX500.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIRlgR5.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIRlgX5.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIRlgR50.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIRlgX50.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIRlgR250.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIRlgX250.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIRlgR500.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIRlgX500.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GILlgR5.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GILlgX5.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GILlgR50.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GILlgX50.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GILlgR250.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GILlgX250.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GILlgR500.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GILlgX500.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIRamR5.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIRamX5.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIRamR50.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIRamX50.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIRamR250.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIRamX250.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIRamR500.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIRamX500.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GILamR5.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GILamX5.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GILamR50.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GILamX50.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GILamR250.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GILamX250.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GILamR500.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GILamX500.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIBlgR5.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIBlgX5.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIBlgR50.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIBlgX50.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIBlgR250.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIBlgX250.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIBlgR500.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIBlgX500.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIChecksum.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIBloodMax.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIBloodMin.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIPulse.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIWaist.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIHip.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIDummy1.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIDummy2.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIDummy3.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIDummy4.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIDummy5.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIDummy6.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIDummy7.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIDummy8.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GITbwPer.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIStdFatPer.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIStdMuscleMass.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIBalArm.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIBalLeg.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIAthPoint.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIGoalFatPer.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIGoalWeight.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIGoalFatMass.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIGoalDifFatMass.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GILbdR1.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GILbdX1.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GILbdR1000.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GILbdX1000.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIRlgR1.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIRlgX1.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIRlgR1000.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIRlgX1000.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GILlgR1.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GILlgX1.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GILlgR1000.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GILlgX1000.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIRamR1.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIRamX1.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIRamR1000.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIRamX1000.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GILamR1.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GILamX1.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GILamR1000.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GILamX1000.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIBlgR1.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIBlgX1.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIBlgR1000.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIBlgX1000.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GILbdPhase.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIRlgPhase.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GILlgPhase.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIRamPhase.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GILamPhase.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIBlgPhase.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GISokuteiLongDate.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GISarcopeniaObesityZenshinKinnikuRyoDivSquareH.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GISarcopeniaObesityZenshinKinnikuRyoDivTaijyu.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GISarcopeniaObesityShishiKinnikuRyoDivSquareH.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GISarcopeniaObesityShishiKinnikuRyoDivTaijyu.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIContactCondition.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIBamR1.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIBamX1.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIBamR5.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIBamX5.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIBamR50.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIBamX50.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIBamR250.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIBamX250.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIBamR500.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIBamX500.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIBamR1000.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIBamX1000.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIRbdR1.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIRbdX1.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIRbdR5.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIRbdX5.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIRbdR50.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIRbdX50.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIRbdR250.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIRbdX250.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIRbdR500.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIRbdX500.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIRbdR1000.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIRbdX1000.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIBamPhase.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIRbdPhase.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIAdroitnessScore.Name, Type.GetType("System.String"))         'Ver1.2.2t Add
        dtbSokutei.Columns.Add(GIEcwPer.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIProtein.Name, Type.GetType("System.String"))
        dtbSokutei.Columns.Add(GIBodyType2.Name, Type.GetType("System.String"))
        ' Key columns are found by position, which relies on the Add order above matching each
        ' Column.No (1, 3 and 4).
        dtbSokutei.PrimaryKey = New DataColumn() {dtbSokutei.Columns(GIId.No), dtbSokutei.Columns(GIMDate.No), dtbSokutei.Columns(GIMTime.No)}
        ' The returned clone has the same columns and composite key and no rows.
        Return dtbSokutei.Clone()
    End Function

    ''' <summary>
    ''' システムファイルから測定値データを作成する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetMeasureData() As DataTable
        ' Reads the whole measurement file into the keyed schema. As with members, values are
        ' matched to columns by name: schema columns the file lacks stay DBNull, and extra file
        ' columns are dropped. A missing file yields an empty keyed table.
        Dim dtbSokutei As New DataTable
        Dim dtbFromFile As New DataTable

        '測定値ファイル生成（フィールドを作成しスキーマを生成しておく）
        dtbSokutei = CreateMeasureTable()

        'ファイル読み込み
        dtbFromFile = ReadCryptFile(GIMeasureFile)

        For Each drwSokutei As DataRow In dtbFromFile.Rows
            System.Windows.Forms.Application.DoEvents()
            dtbSokutei.ImportRow(drwSokutei)
        Next
        Return dtbSokutei

    End Function

    ''' <summary>
    ''' システムファイルから測定値データ取得
    ''' </summary>
    ''' <param name="strSelectSql">検索条件</param>
    ''' <returns>測定値データ</returns>
    ''' <remarks></remarks>
    Public Function GetMeasureData(ByVal strSelectSql As String, Optional ByVal strOrderSql As String = "") As DataTable
        ' Same pattern as GetMemberData, applied to measurements. It does a full reload, runs
        ' Select with the given filter and optional sort such as 測定日 DESC, 測定時刻 DESC, and imports
        ' the matches into a fresh keyed table. This overload is told apart from the private
        ' parameterless loader only by its parameters.
        Dim drwResult() As DataRow
        Dim dtbSelectData As New DataTable
        Dim dtbMasterData As New DataTable

        dtbSelectData = New DataTable
        dtbMasterData = GetMeasureData()

        '測定データ選択取得
        drwResult = dtbMasterData.Select(strSelectSql, strOrderSql)

        dtbSelectData = dtbMasterData.Clone

        For Each drwSokuteiData As DataRow In drwResult
            System.Windows.Forms.Application.DoEvents()
            dtbSelectData.ImportRow(drwSokuteiData)
        Next
        Return dtbSelectData

    End Function

    ''' <summary>
    ''' 測定値データ挿入
    ''' </summary>
    ''' <param name="drwData">登録データ</param>
    ''' <returns>処理可否</returns>
    ''' <remarks></remarks>
    Public Function InsertMeasure(ByVal drwData As DataRow) As Boolean
        'Get In Shapeの測定データを書き込む
        Return WriteAddCryptFile(drwData, GIMeasureFile)

    End Function

    ''' <summary>
    ''' データ削除
    ''' </summary>
    ''' <param name="strDelId">削除ID</param>
    ''' <param name="strDelDate">削除日付</param>
    ''' <param name="strDelTime">削除時刻</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DeleteMeasure(ByVal strDelId As String, ByVal strDelDate As String, ByVal strDelTime As String) As Boolean
        ' Removes the single measurement identified by member ID, date and time, then rewrites the
        ' file from the remaining rows.
        Dim dtbSokutei As New DataTable

        dtbSokutei = GetMeasureData()

        ' Find takes the key values in PrimaryKey order: ID, then date, then time. They must match
        ' the stored text exactly, including case, because the key columns are strings in a
        ' case-sensitive table.
        dtbSokutei.Rows.Find(New String() {strDelId, strDelDate, strDelTime}).Delete()

        ' Rewriting regenerates the header from the GI schema, so the stored column order becomes
        ' the GI order.
        Return WriteOverCryptFile(dtbSokutei, GIMeasureFile)

    End Function

    ''' <summary>
    ''' データ削除
    ''' </summary>
    ''' <param name="strDelId">削除ID</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DeleteMeasure(ByVal strDelId As String) As Boolean

        ' Removes every measurement of one member by selecting all the other rows and writing only
        ' those back; no row is deleted in memory.
        Dim dtbSokutei As DataTable

        ' Single quotes in the ID are doubled so that the value forms a valid string literal in
        ' the filter. For example, an ID of O'B becomes the expression 会員ID <> 'O''B'.
        dtbSokutei = GetMeasureData(GIId.Name & " <> '" & Replace(strDelId, "'", "''") & "'")

        ' If no row had that ID, the file is still rewritten, with the same rows.
        Return WriteOverCryptFile(dtbSokutei, GIMeasureFile)

    End Function
#End Region

    '*************************************************************************************************
    ' システムファイルからテーブルを返す
    '*************************************************************************************************
#Region "共通SUB"

    ''' <summary>
    ''' All three header patterns are built the same way. Each Column is turned into its escaped
    ''' Name, the one string entry is kept as a raw alternation group, and the results are joined
    ''' with commas. Escaping matters because names such as 左半身R(1kHz) contain parentheses that
    ''' would otherwise form groups. The array mixes Column and String, so c.Name is resolved at run
    ''' time. These instance field initializers run after the SD fields declared above; placing them
    ''' earlier would leave those fields Nothing.
    ''' </summary>
    Private HeaderTextMC780A As Text.RegularExpressions.Regex =
        New Text.RegularExpressions.Regex(
            String.Join(",", {
                SDModel, SDId, SDStatus, SDMDate, SDMTime, SDBodyType, SDGender, SDAge, SDHeight, SDTare, SDWeight, SDFatPer, SDFatMass, SDFfm,
                SDMuscleMass, SDMuscleScore, SDBoneMass, SDTbwMass, SDTbwPer, SDIcw, SDEcw, SDEcwPer, SDBmi, SDStdWeight, SDObesity, SDStdFatPer, SDStdMuscleMass, SDVfr, SDLegPoint, SDBmrKc, SDBmrKj, SDBmrLevel, SDMetaAge, SDBalArm, SDBalLeg, SDAthPoint, SDGoalFatPer, SDGoalWeight, $"({SDGoalFatMass.Name}|{SDGoalFatMassMC780AN.Name})", SDGoalDifFatMass,
                SDRlgFatPer, SDRlgFatMass, SDRlgFfm, SDRlgMuscleMass, SDRlgFatScore, SDRlgMusScore, SDLlgFatPer, SDLlgFatMass, SDLlgFfm, SDLlgMuscleMass, SDLlgFatScore, SDLlgMusScore,
                SDRamFatPer, SDRamFatMass, SDRamFfm, SDRamMuscleMass, SDRamFatScore, SDRamMusScore, SDLamFatPer, SDLamFatMass, SDLamFfm, SDLamMuscleMass, SDLamFatScore, SDLamMusScore,
                SDTruFatPer, SDTruFatMass, SDTruFfm, SDTruMuscleMass, SDTruFatScore, SDTruMusScore,
                SDLbdR1, SDLbdX1, SDLbdR5, SDLbdX5, SDLbdR50, SDLbdX50, SDLbdR250, SDLbdX250, SDLbdR500, SDLbdX500, SDLbdR1000, SDLbdX1000,
                SDRlgR1, SDRlgX1, SDRlgR5, SDRlgX5, SDRlgR50, SDRlgX50, SDRlgR250, SDRlgX250, SDRlgR500, SDRlgX500, SDRlgR1000, SDRlgX1000,
                SDLlgR1, SDLlgX1, SDLlgR5, SDLlgX5, SDLlgR50, SDLlgX50, SDLlgR250, SDLlgX250, SDLlgR500, SDLlgX500, SDLlgR1000, SDLlgX1000,
                SDRamR1, SDRamX1, SDRamR5, SDRamX5, SDRamR50, SDRamX50, SDRamR250, SDRamX250, SDRamR500, SDRamX500, SDRamR1000, SDRamX1000,
                SDLamR1, SDLamX1, SDLamR5, SDLamX5, SDLamR50, SDLamX50, SDLamR250, SDLamX250, SDLamR500, SDLamX500, SDLamR1000, SDLamX1000,
                SDBlgR1, SDBlgX1, SDBlgR5, SDBlgX5, SDBlgR50, SDBlgX50, SDBlgR250, SDBlgX250, SDBlgR500, SDBlgX500, SDBlgR1000, SDBlgX1000,
                SDLbdPhase, SDRlgPhase, SDLlgPhase, SDRamPhase, SDLamPhase, SDBlgPhase, SDCheckSum,
                SDUserName, SDGsOn, SDDummy1, SDDummy2, SDDummy3, SDDummy4, SDDummy5
            }.Select(Function(c) If(TypeOf c Is String, c, Text.RegularExpressions.Regex.Escape(c.Name))).ToArray))
    ''' <summary>
    ''' Differs from the first pattern by adding SDContactCondition after the status field and using
    ''' the short-form impedance names. It also adds the right-half-body block, SDRbdPhase and the
    ''' five ratio and ALM fields, and uses SDBmrKjMC780AN, whose text equals SDBmrKc's.
    ''' </summary>
    Private HeaderTextMC780AN As Text.RegularExpressions.Regex =
        New Text.RegularExpressions.Regex(
            String.Join(",", {
                SDModel, SDId, SDStatus, SDContactCondition, SDMDate, SDMTime, SDBodyType, SDGender, SDAge, SDHeight, SDTare, SDWeight, SDFatPer, SDFatMass, SDFfm,
                SDMuscleMass, SDMuscleScore, SDBoneMass, SDTbwMass, SDTbwPer, SDIcw, SDEcw, SDEcwPer, SDBmi, SDStdWeight, SDObesity, SDStdFatPer, SDStdMuscleMass, SDVfr, SDLegPoint, SDBmrKc, SDBmrKjMC780AN, SDBmrLevel, SDMetaAge, SDBalArm, SDBalLeg, SDAthPoint, SDGoalFatPer, SDGoalWeight, $"({SDGoalFatMass.Name}|{SDGoalFatMassMC780AN.Name})", SDGoalDifFatMass,
                SDRlgFatPer, SDRlgFatMass, SDRlgFfm, SDRlgMuscleMass, SDRlgFatScore, SDRlgMusScore, SDLlgFatPer, SDLlgFatMass, SDLlgFfm, SDLlgMuscleMass, SDLlgFatScore, SDLlgMusScore,
                SDRamFatPer, SDRamFatMass, SDRamFfm, SDRamMuscleMass, SDRamFatScore, SDRamMusScore, SDLamFatPer, SDLamFatMass, SDLamFfm, SDLamMuscleMass, SDLamFatScore, SDLamMusScore,
                SDTruFatPer, SDTruFatMass, SDTruFfm, SDTruMuscleMass, SDTruFatScore, SDTruMusScore,
                SDLbdR1MC780AN, SDLbdX1MC780AN, SDLbdR5MC780AN, SDLbdX5MC780AN, SDLbdR50MC780AN, SDLbdX50MC780AN, SDLbdR250MC780AN, SDLbdX250MC780AN, SDLbdR500MC780AN, SDLbdX500MC780AN, SDLbdR1000MC780AN, SDLbdX1000MC780AN,
                SDRlgR1MC780AN, SDRlgX1MC780AN, SDRlgR5MC780AN, SDRlgX5MC780AN, SDRlgR50MC780AN, SDRlgX50MC780AN, SDRlgR250MC780AN, SDRlgX250MC780AN, SDRlgR500MC780AN, SDRlgX500MC780AN, SDRlgR1000MC780AN, SDRlgX1000MC780AN,
                SDLlgR1MC780AN, SDLlgX1MC780AN, SDLlgR5MC780AN, SDLlgX5MC780AN, SDLlgR50MC780AN, SDLlgX50MC780AN, SDLlgR250MC780AN, SDLlgX250MC780AN, SDLlgR500MC780AN, SDLlgX500MC780AN, SDLlgR1000MC780AN, SDLlgX1000MC780AN,
                SDRamR1MC780AN, SDRamX1MC780AN, SDRamR5MC780AN, SDRamX5MC780AN, SDRamR50MC780AN, SDRamX50MC780AN, SDRamR250MC780AN, SDRamX250MC780AN, SDRamR500MC780AN, SDRamX500MC780AN, SDRamR1000MC780AN, SDRamX1000MC780AN,
                SDLamR1MC780AN, SDLamX1MC780AN, SDLamR5MC780AN, SDLamX5MC780AN, SDLamR50MC780AN, SDLamX50MC780AN, SDLamR250MC780AN, SDLamX250MC780AN, SDLamR500MC780AN, SDLamX500MC780AN, SDLamR1000MC780AN, SDLamX1000MC780AN,
                SDBlgR1MC780AN, SDBlgX1MC780AN, SDBlgR5MC780AN, SDBlgX5MC780AN, SDBlgR50MC780AN, SDBlgX50MC780AN, SDBlgR250MC780AN, SDBlgX250MC780AN, SDBlgR500MC780AN, SDBlgX500MC780AN, SDBlgR1000MC780AN, SDBlgX1000MC780AN,
                SDRbdR1, SDRbdX1, SDRbdR5, SDRbdX5, SDRbdR50, SDRbdX50, SDRbdR250, SDRbdX250, SDRbdR500, SDRbdX500, SDRbdR1000, SDRbdX1000,
                SDLbdPhaseMC780AN, SDRlgPhaseMC780AN, SDLlgPhaseMC780AN, SDRamPhaseMC780AN, SDLamPhaseMC780AN, SDBlgPhaseMC780AN, SDRbdPhase,
                SDSarcopeniaObesityZenshinKinnikuRyoDivSquareH, SDSarcopeniaObesityZenshinKinnikuRyoDivTaijyu, SDSarcopeniaObesityShishiKinnikuRyoDivSquareH, SDSarcopeniaObesityShishiKinnikuRyoDivTaijyu, SDAdroitnessScore,
                SDCheckSum, SDUserName, SDGsOn, SDDummy1, SDDummy2, SDDummy3, SDDummy4, SDDummy5
            }.Select(Function(c) If(TypeOf c Is String, c, Text.RegularExpressions.Regex.Escape(c.Name))).ToArray))
    ''' <summary>
    ''' Same as the second pattern plus SDBodyType2 after the body-type field and SDProtein after
    ''' the leg balance field.
    ''' </summary>
    Private HeaderTextMC780MANJ As Text.RegularExpressions.Regex =
        New Text.RegularExpressions.Regex(
            String.Join(",", {
                SDModel, SDId, SDStatus, SDContactCondition, SDMDate, SDMTime, SDBodyType, SDBodyType2, SDGender, SDAge, SDHeight, SDTare, SDWeight, SDFatPer, SDFatMass, SDFfm,
                SDMuscleMass, SDMuscleScore, SDBoneMass, SDTbwMass, SDTbwPer, SDIcw, SDEcw, SDEcwPer, SDBmi, SDStdWeight, SDObesity, SDStdFatPer, SDStdMuscleMass, SDVfr, SDLegPoint, SDBmrKc, SDBmrKjMC780AN, SDBmrLevel, SDMetaAge, SDBalArm, SDBalLeg, SDProtein, SDAthPoint, SDGoalFatPer, SDGoalWeight, $"({SDGoalFatMass.Name}|{SDGoalFatMassMC780AN.Name})", SDGoalDifFatMass,
                SDRlgFatPer, SDRlgFatMass, SDRlgFfm, SDRlgMuscleMass, SDRlgFatScore, SDRlgMusScore, SDLlgFatPer, SDLlgFatMass, SDLlgFfm, SDLlgMuscleMass, SDLlgFatScore, SDLlgMusScore,
                SDRamFatPer, SDRamFatMass, SDRamFfm, SDRamMuscleMass, SDRamFatScore, SDRamMusScore, SDLamFatPer, SDLamFatMass, SDLamFfm, SDLamMuscleMass, SDLamFatScore, SDLamMusScore,
                SDTruFatPer, SDTruFatMass, SDTruFfm, SDTruMuscleMass, SDTruFatScore, SDTruMusScore,
                SDLbdR1MC780AN, SDLbdX1MC780AN, SDLbdR5MC780AN, SDLbdX5MC780AN, SDLbdR50MC780AN, SDLbdX50MC780AN, SDLbdR250MC780AN, SDLbdX250MC780AN, SDLbdR500MC780AN, SDLbdX500MC780AN, SDLbdR1000MC780AN, SDLbdX1000MC780AN,
                SDRlgR1MC780AN, SDRlgX1MC780AN, SDRlgR5MC780AN, SDRlgX5MC780AN, SDRlgR50MC780AN, SDRlgX50MC780AN, SDRlgR250MC780AN, SDRlgX250MC780AN, SDRlgR500MC780AN, SDRlgX500MC780AN, SDRlgR1000MC780AN, SDRlgX1000MC780AN,
                SDLlgR1MC780AN, SDLlgX1MC780AN, SDLlgR5MC780AN, SDLlgX5MC780AN, SDLlgR50MC780AN, SDLlgX50MC780AN, SDLlgR250MC780AN, SDLlgX250MC780AN, SDLlgR500MC780AN, SDLlgX500MC780AN, SDLlgR1000MC780AN, SDLlgX1000MC780AN,
                SDRamR1MC780AN, SDRamX1MC780AN, SDRamR5MC780AN, SDRamX5MC780AN, SDRamR50MC780AN, SDRamX50MC780AN, SDRamR250MC780AN, SDRamX250MC780AN, SDRamR500MC780AN, SDRamX500MC780AN, SDRamR1000MC780AN, SDRamX1000MC780AN,
                SDLamR1MC780AN, SDLamX1MC780AN, SDLamR5MC780AN, SDLamX5MC780AN, SDLamR50MC780AN, SDLamX50MC780AN, SDLamR250MC780AN, SDLamX250MC780AN, SDLamR500MC780AN, SDLamX500MC780AN, SDLamR1000MC780AN, SDLamX1000MC780AN,
                SDBlgR1MC780AN, SDBlgX1MC780AN, SDBlgR5MC780AN, SDBlgX5MC780AN, SDBlgR50MC780AN, SDBlgX50MC780AN, SDBlgR250MC780AN, SDBlgX250MC780AN, SDBlgR500MC780AN, SDBlgX500MC780AN, SDBlgR1000MC780AN, SDBlgX1000MC780AN,
                SDRbdR1, SDRbdX1, SDRbdR5, SDRbdX5, SDRbdR50, SDRbdX50, SDRbdR250, SDRbdX250, SDRbdR500, SDRbdX500, SDRbdR1000, SDRbdX1000,
                SDLbdPhaseMC780AN, SDRlgPhaseMC780AN, SDLlgPhaseMC780AN, SDRamPhaseMC780AN, SDLamPhaseMC780AN, SDBlgPhaseMC780AN, SDRbdPhase,
                SDSarcopeniaObesityZenshinKinnikuRyoDivSquareH, SDSarcopeniaObesityZenshinKinnikuRyoDivTaijyu, SDSarcopeniaObesityShishiKinnikuRyoDivSquareH, SDSarcopeniaObesityShishiKinnikuRyoDivTaijyu, SDAdroitnessScore,
                SDCheckSum, SDUserName, SDGsOn, SDDummy1, SDDummy2, SDDummy3, SDDummy4, SDDummy5
            }.Select(Function(c) If(TypeOf c Is String, c, Text.RegularExpressions.Regex.Escape(c.Name))).ToArray))

    ''' <summary>
    ''' True when the line contains any of the three joined header sequences. The patterns are not
    ''' anchored, so a line with extra text before or after a known sequence still matches. The
    ''' result is a plain OR, so the order of the three checks does not change it.
    ''' </summary>
    Private Function ValidateSDDataHeaderColumnName(ByVal line As String) As Boolean
        Return HeaderTextMC780MANJ.IsMatch(line) OrElse HeaderTextMC780AN.IsMatch(line) OrElse HeaderTextMC780A.IsMatch(line)
    End Function

    ''' <summary>
    ''' システムファイルから取得しDataTableを作成
    ''' </summary>
    ''' <param name="strFileName">ファイル名(絶対パス)</param>
    ''' <returns>測定データテーブル</returns>
    ''' <remarks></remarks>
    Public Function ReadCsvFile(ByVal strFileName As String, ByRef lngClmCount As Long) As DataTable
        ' Loads a plain Shift-JIS CSV export into an untyped all-String table. The first line
        ' gives the column names, and each later line becomes a row. lngClmCount is set only while
        ' reading the header, so for a missing file nothing is read, the table has no columns, and
        ' lngClmCount keeps the caller's value.
        Dim fs As System.IO.StreamReader = Nothing
        Dim bolFirstRow As Boolean = True
        Dim strLine As String
        Dim dattable As New DataTable
        Dim datRow As DataRow
        Dim strClmArray() As String
        Dim lngClmNum As Integer = 0
        'ファイルが存在するか確認する
        If System.IO.File.Exists(strFileName) = True Then
            ' Try/Finally has no Catch: any read or parse error reaches the caller after the
            ' reader is closed, and the partly filled table is discarded.
            Try
                'ファイルをオープン
                fs = New System.IO.StreamReader(strFileName, System.Text.Encoding.GetEncoding(shift_jis))

                'ファイルの最後まで繰り返し
                While fs.Peek() > -1
                    strLine = fs.ReadLine()
                    strClmArray = SplitCsvString(strLine)
                    'Ver1.1.8 0からMaxまでの項目に増加変更。3箇所改 Start 2016/01/15
                    'レコード追加（1行目はカラム情報として取得）
                    If bolFirstRow = True Then
                        'MC-780Aのデータかどうか
                        If ValidateSDDataHeaderColumnName(strLine) Then
                            ' A recognised layout reports the full 177 even when its header is
                            ' shorter, as the first pattern's header is.
                            lngClmCount = SDClmCount
                        Else
                            ' For an unknown header the count is simply the number of split header
                            ' fields, so a 3-field header reports 3.
                            lngClmCount = strClmArray.Length
                        End If
                        ' The brackets let the keyword CType be used as a variable name.
                        Dim [cType] As Type = Type.GetType("System.String")
                        Dim BmrKcIdx As Int32 = 0
                        For Each clmName As String In strClmArray
                            Dim clmModifyName As String = clmName
                            ' Any non-empty header that occurs inside SDBmrKc.Name counts as a
                            ' basal-metabolism column. The first one is renamed to SDBmrKc.Name
                            ' and each later one to SDBmrKj.Name. A header with two identical
                            ' 基礎代謝量 fields therefore gets distinct names, where
                            ' DataColumnCollection.Add would otherwise throw
                            ' DuplicateNameException. Other duplicate header names are not
                            ' renamed.
                            If clmName <> String.Empty AndAlso SDBmrKc.Name.Contains(clmName) Then
                                If BmrKcIdx = 0 Then
                                    clmModifyName = SDBmrKc.Name
                                Else
                                    clmModifyName = SDBmrKj.Name
                                End If
                                BmrKcIdx += 1
                            End If
                            dattable.Columns.Add(clmModifyName, [cType])
                        Next
                        bolFirstRow = False
                    Else
                        ' Fields are placed by position. A line with fewer fields than the header
                        ' leaves the remaining columns DBNull, while a line with more fields makes
                        ' the indexer throw.
                        datRow = dattable.NewRow()
                        For lngClmNum = 0 To strClmArray.Length - 1
                            datRow(lngClmNum) = strClmArray(lngClmNum)
                        Next
                        dattable.Rows.Add(datRow)
                        'Ver1.1.8 0からMaxまでの項目に増加変更。3箇所改 End 2016/01/15
                    End If
                End While
            Finally
                'ファイルをクローズ
                If fs IsNot Nothing Then fs.Close()
            End Try
        End If

        ' The returned table has no primary key or constraints.
        Return dattable
    End Function

    ''' <summary>
    ''' Returns False, without error, when the file does not exist, and True after a successful
    ''' delete. Any other failure propagates as an exception.
    ''' </summary>
    Public Function DeleteFile(ByVal strFileName As String) As Boolean
        Dim fi As System.IO.FileInfo
        Dim ret As Boolean = False
        fi = New System.IO.FileInfo(strFileName)
        If fi.Exists Then
            '読み取り専用属性があればはずす
            If ((fi.Attributes And System.IO.FileAttributes.ReadOnly) = System.IO.FileAttributes.ReadOnly) Then
                ' FileInfo.Delete fails on a read-only file, so the flag is cleared first; setting
                ' Normal replaces all of the file's attributes.
                fi.Attributes = System.IO.FileAttributes.Normal
            End If
            fi.Delete()
            ret = True
        End If
        Return ret

    End Function
    ''' <summary>
    ''' Joins fields into one CSV line. A field is wrapped in double quotes when it contains a
    ''' quote, a comma or Environment.NewLine, and every quote inside it is doubled: the fields a,
    ''' b,c and x"y give a,"b,c","x""y". The quote-doubled text is written back into the caller's
    ''' array. Every element must be non-Nothing; the writers fill the arrays with ToString results,
    ''' and DBNull gives an empty string.
    ''' </summary>
    Private Function CleateCsvString(ByVal strData() As String) As String
        Dim strCsvWord As New Text.StringBuilder
        Dim lngCnt As Int32
        For lngCnt = 0 To strData.Length - 1
            '引数の文字列をCSV形式に変換するとき、「,」を含む場合は「"」で括る。
            Dim bolEnclosedQuotes As Boolean '引数の内容を括るか括らないか
            '２段構えで文字列を渡している
            bolEnclosedQuotes = strData(lngCnt).IndexOf("""") > -1 OrElse
                                strData(lngCnt).IndexOf(",") > -1 OrElse
                                strData(lngCnt).IndexOf(Environment.NewLine) > -1

            '引数の内容に「"」がある場合は、「"」を2つ重ねる必要がある
            strData(lngCnt) = strData(lngCnt).Replace("""", """""")
            '↓２段構えのうち最初の括り
            If bolEnclosedQuotes = True Then strCsvWord.Append("""")
            '↓２段構えのうち文字列を渡す
            strCsvWord.Append(strData(lngCnt))
            '↓２段構えのうち２つ目の括り
            If bolEnclosedQuotes Then strCsvWord.Append("""")
            ' A comma follows every field but the last, so n fields give n-1 separators. A
            ' trailing empty field therefore leaves a trailing comma, which SplitCsvString reads
            ' back as an empty field.
            If lngCnt < strData.Length - 1 Then
                strCsvWord.Append(",")
            End If
        Next
        Return strCsvWord.ToString
    End Function
    ''' <summary>
    ''' Splits one line on commas that lie outside double quotes. Each quote toggles the in-quotes
    ''' state, so a doubled quote inside a quoted field toggles twice and leaves it unchanged. A
    ''' field that starts and ends with a quote loses those quotes and has its doubled quotes
    ''' collapsed. Trace for a,"b,c", gives three fields: a, then b,c, then an empty field from the
    ''' final comma.
    ''' </summary>
    Private Function SplitCsvString(ByVal strData As String) As String()
        If (strData Is Nothing) Then
            Throw New ArgumentNullException("str")
        End If

        Dim i As Integer = 0
        Dim iL As Integer = strData.Length
        Dim j As Integer = 0
        ' After the loop, c holds the last character read. Starting it at NullChar lets an empty
        ' line fall through to the final branch, which yields one empty field.
        Dim c As Char = ControlChars.NullChar
        Dim bolEnclosedQuotes As Boolean = False
        Dim listStr As New ArrayList
        Dim partialStr As String = String.Empty

        While i < iL
            c = strData.Chars(i)

            If (Not bolEnclosedQuotes AndAlso c.Equals(","c)) Then
                ' j marks the start of the current field, so the field runs from j up to this
                ' comma. Surrounding quotes are still present until the check below.
                partialStr = strData.Substring(j, i - j)

                ' Only a field enclosed at both ends is unquoted. Text such as ab"c keeps its
                ' inner quote as read.
                If (partialStr.StartsWith("""") AndAlso
                    partialStr.EndsWith("""")) Then
                    partialStr = partialStr.Substring(1, partialStr.Length - 2).Replace("""""", """")
                End If
                listStr.Add(partialStr)

                '次の読み出し開始位置を設定
                j = i + 1
            Else
                ' Quotes toggle the state wherever they appear, not only at the start of a field.
                If (c.Equals(""""c)) Then
                    'ダブルクォーテーションの出現で、括りを反転 括りがダブルクォーテーションの場合はTrue括りでない場合はFalseに
                    bolEnclosedQuotes = Not bolEnclosedQuotes
                End If
            End If
            i += 1

        End While

        ' A line ending in a comma adds a trailing empty field. Otherwise the text after the last
        ' comma, or the whole line if there was no comma, becomes the final field, unquoted the
        ' same way.
        If (c.Equals(","c)) Then
            listStr.Add("")
        Else
            partialStr = strData.Substring(j, i - j)

            If (partialStr.StartsWith("""") AndAlso
                partialStr.EndsWith("""")) Then
                partialStr = partialStr.Substring(1, partialStr.Length - 2).Replace("""""", """")
            End If
            listStr.Add(partialStr)
        End If

        ' The result always has at least one element.
        Return DirectCast(listStr.ToArray(GetType(String)), String())
    End Function

    ''' <summary>
    ''' Turns a text line into the stored form. It gets the line's bytes in the given code page,
    ''' swaps each adjacent pair of bytes, and Base64-encodes the result. For the text ABC, the
    ''' bytes 41 42 43 become 42 41 43, which gives QkFD. Every call in this class omits the code
    ''' page, so 0 is used both here and in DecodeCryptString. The output holds only Base64
    ''' characters, so the Shift-JIS writer stores it unchanged.
    ''' </summary>
    Private Function EncodeCryptString(ByRef strData As String, Optional ByVal intCodePage As Integer = 0) As String
        Dim strResult As String
        Dim bytData As Byte()
        Dim i As Integer
        Dim bytTmp As Byte

        bytData = System.Text.Encoding.GetEncoding(intCodePage).GetBytes(strData)
        ' With Step 2 and an upper bound of Length - 2, the loop visits the pairs (0,1), (2,3) and
        ' so on. For a 5-byte array, i takes the values 0 and 2 and byte 4 stays in place; an
        ' empty or 1-byte array is left as is.
        For i = 0 To bytData.Length - 2 Step 2
            bytTmp = bytData(i)
            bytData(i) = bytData(i + 1)
            bytData(i + 1) = bytTmp
        Next

        strResult = Convert.ToBase64String(bytData)

        Return strResult

    End Function

    ''' <summary>
    ''' Inverse of EncodeCryptString: it Base64-decodes the line, undoes the pair swap (the swap is
    ''' its own inverse), and decodes the bytes with the same code page. The code page must match
    ''' the one used when encoding, or the text comes back garbled.
    ''' </summary>
    Private Function DecodeCryptString(ByRef strData As String, Optional ByVal intCodePage As Integer = 0) As String
        Dim strResult As String
        Dim bytData As Byte()
        Dim i As Integer
        Dim bytTmp As Byte

        ' A line that is not valid Base64 makes FromBase64String throw FormatException, which
        ' stops ReadCryptFile for the whole file.
        bytData = Convert.FromBase64String(strData)
        For i = 0 To bytData.Length - 2 Step 2
            bytTmp = bytData(i)
            bytData(i) = bytData(i + 1)
            bytData(i + 1) = bytTmp
        Next

        strResult = System.Text.Encoding.GetEncoding(intCodePage).GetString(bytData)

        Return strResult

    End Function
    ''' <summary>
    ''' システムファイルから取得しDataTableを作成
    ''' </summary>
    ''' <param name="strFileName">ファイル名(絶対パス)</param>
    ''' <returns>測定データテーブル</returns>
    ''' <remarks></remarks>
    Public Function ReadCryptFile(ByVal strFileName As String) As DataTable

        ' Loads an encoded store file. Each line is decoded and split as CSV; the first becomes
        ' String column names, and later lines become rows. A missing file gives an empty table
        ' with no columns, which the loaders turn into an empty keyed table.
        Dim fs As System.IO.StreamReader = Nothing
        Dim bolFirstRow As Boolean = True
        Dim strLine As String
        Dim dattable As New DataTable
        Dim datRow As DataRow
        Dim strClmArray() As String
        Dim lngClmNum As Integer = 0
        ' Header field count, used below to drop surplus fields in data lines instead of failing
        ' on them.
        Dim lngClmCount As Long = 0                                                                         'Ver1.2.0r Add 2022/09/27
        'ファイルが存在するか確認する
        If System.IO.File.Exists(strFileName) = True Then
            Try
                'ファイルをオープン
                fs = New System.IO.StreamReader(strFileName, System.Text.Encoding.GetEncoding(shift_jis))

                'ファイルの最後まで繰り返し
                While fs.Peek() > -1
                    strLine = fs.ReadLine()
                    strClmArray = SplitCsvString(DecodeCryptString(strLine))
                    'レコード追加（1行目はカラム情報として取得）
                    If bolFirstRow = True Then
                        lngClmCount = strClmArray.Length                                                    'Ver1.2.0r Add 2022/09/06
                        For Each clmName As String In strClmArray
                            ' Columns are named exactly as in the stored header, so duplicate
                            ' names in that header would make Add throw.
                            dattable.Columns.Add(clmName, Type.GetType("System.String"))
                        Next
                        bolFirstRow = False
                    Else
                        datRow = dattable.NewRow()
                        For lngClmNum = 0 To strClmArray.Length - 1
                            'Ver1.2.0r Add Start 2022/09/27
                            If lngClmNum < lngClmCount Then
                                datRow(lngClmNum) = strClmArray(lngClmNum)
                            End If
                            'Ver1.2.0r Add End 2022/09/27
                        Next
                        dattable.Rows.Add(datRow)
                    End If
                End While
            Finally
                'ファイルをクローズ
                If fs IsNot Nothing Then fs.Close()
            End Try
        End If
        ' No key is set here; CreateMemberData and GetMeasureData add one by importing into their
        ' own schemas.
        Return dattable
    End Function
    ''' <summary>
    ''' ファイルに追加
    ''' </summary>
    ''' <param name="drwData">書き込みデータ</param>
    ''' <param name="strFileName">ファイル名(絶対パス)</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function WriteAddCryptFile(ByVal drwData As DataRow, ByVal strFileName As String) As Boolean
        ' Appends one row as a single encoded line. The file must already exist: when it does not,
        ' Exit Try jumps to Finally and False is returned without creating the file. Values are
        ' written in the row's column order with ToString, so DBNull becomes an empty field, and
        ' nothing checks that this order matches the file's header.
        Dim ret As Boolean = False

        Dim sw As System.IO.StreamWriter = Nothing
        ' The array is sized from the row's value count before the Try, so a Nothing row fails
        ' before any file is opened.
        Dim strWord(drwData.ItemArray.Length - 1) As String
        Try
            If Not System.IO.File.Exists(strFileName) Then
                Exit Try
            End If

            '書き込み用のファイルをオープン
            sw = New System.IO.StreamWriter(strFileName, True, System.Text.Encoding.GetEncoding(shift_jis))
            Dim col As Integer
            For col = 0 To drwData.ItemArray.Length - 1 Step 1
                strWord(col) = drwData(col).ToString
            Next
            'ファイルに書き込み
            sw.WriteLine(EncodeCryptString(CleateCsvString(strWord)))
            ' Reached only after WriteLine returns. An exception while writing propagates to the
            ' caller once Finally has closed the writer.
            ret = True
        Finally
            If sw IsNot Nothing Then sw.Close()
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' ファイルを上書き
    ''' </summary>
    ''' <param name="dtbData">書き込みデータ</param>
    ''' <param name="strFileName">ファイル名(絶対パス)</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function WriteOverCryptFile(ByVal dtbData As DataTable, ByVal strFileName As String) As Boolean
        ' Replaces a store file's entire contents with a header line of the table's column names,
        ' followed by one encoded line per row. A backup copy is taken to a temporary file first.
        ' If anything fails after that, Finally copies the backup back over the target, then
        ' deletes the backup in either case, and the exception still reaches the caller. A missing
        ' target returns False with nothing written.
        Dim ret As Boolean = False
        Dim tmpfile As String = String.Empty
        Dim sw As System.IO.StreamWriter = Nothing
        ' Both arrays are sized from the column count, so every row is written with exactly that
        ' many fields.
        Dim strWord(dtbData.Columns.Count - 1) As String
        Dim strTmp(dtbData.Columns.Count - 1) As String
        Dim lngClmNum As Integer = 0
        Try
            If Not System.IO.File.Exists(strFileName) Then
                Exit Try
            End If
            ' GetTempFileName creates an empty, uniquely named file and returns its path. Copy
            ' with overwrite True then fills it with the target's current contents.
            tmpfile = System.IO.Path.GetTempFileName()

            System.IO.File.Copy(strFileName, tmpfile, True)

            '書き込み用のファイルをオープン
            sw = New System.IO.StreamWriter(strFileName, False, System.Text.Encoding.GetEncoding(shift_jis))
            For lngClmNum = 0 To strWord.Length - 1
                ' ToString of a DataColumn without an expression gives its name, so the header
                ' holds the column names that ReadCryptFile will read back.
                strWord(lngClmNum) = dtbData.Columns(lngClmNum).ToString
            Next
            'ファイルに書き込み
            sw.WriteLine(EncodeCryptString(CleateCsvString(strWord)))
            'データ設定
            For Each drwSokutei As DataRow In dtbData.Rows
                ' strTmp is reused for every row. Each element is overwritten before
                ' CleateCsvString runs, so the quote-doubling it writes into the array never
                ' carries over to the next row.
                For lngClmNum = 0 To strTmp.Length - 1
                    strTmp(lngClmNum) = drwSokutei(lngClmNum).ToString
                Next
                sw.WriteLine(EncodeCryptString(CleateCsvString(strTmp)))
            Next
            ' Set only after every row is written; Finally uses it to decide whether to restore
            ' the backup.
            ret = True
        Finally
            If sw IsNot Nothing Then sw.Close()
            ' tmpfile is still empty when the target was missing, so there is nothing to restore
            ' or clean up in that case.
            If tmpfile <> String.Empty Then
                If ret = False Then
                    ' The writer is already closed here, so the partial output can be overwritten
                    ' with the backup.
                    System.IO.File.Copy(tmpfile, strFileName, True)
                End If
                DeleteFile(tmpfile)
            End If
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' ファイルに追加
    ''' </summary>
    ''' <param name="drwData">書き込みデータ</param>
    ''' <param name="strFileName">ファイル名(絶対パス)</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsWriteAddCsvFile(ByVal drwData As DataRow, ByVal strFileName As String) As Boolean
        ' Appends one row as a plain Shift-JIS CSV line, without encoding, using the same quoting
        ' through GetStrCleateCsv. Like WriteAddCryptFile, it returns False without creating a
        ' missing file, writes values in the row's column order with DBNull as an empty field, and
        ' lets write errors propagate after closing the writer.
        Dim bolRet As Boolean = False
        Dim sw As System.IO.StreamWriter = Nothing
        Dim strWord(drwData.ItemArray.Length - 1) As String
        Dim lngCnt As Short = 0
        Dim strLine As String = String.Empty

        Try
            If Not System.IO.File.Exists(strFileName) Then
                Exit Try
            End If

            '書き込み用のファイルをオープン
            sw = New System.IO.StreamWriter(strFileName, True, System.Text.Encoding.GetEncoding(shift_jis))
            '各データ編集
            For lngCnt = 0 To strWord.Length - 1
                strWord(lngCnt) = drwData(lngCnt).ToString
            Next

            '書込みデータ生成
            strLine = GetStrCleateCsv(strWord)

            'ファイルに書き込み(シフトJISで書き込む
            sw.WriteLine(strLine)
            bolRet = True
        Finally
            If sw IsNot Nothing Then sw.Close()
        End Try
        Return bolRet
    End Function

    ''' <summary>
    ''' 書き込み用文字列生成
    ''' </summary>
    ''' <param name="strWord">書き込み文字列配列</param>
    ''' <returns>書き込み文字列</returns>
    ''' <remarks></remarks>
    Private Shared Function GetStrCleateCsv(ByVal strWord() As String) As String
        ' Same quoting and joining as CleateCsvString, including writing the quote-doubled values
        ' back into the caller's array. For example, the fields 1 and a"b give 1,"a""b". Being
        ' Shared, it needs no instance state.
        Dim strCsvWord As New Text.StringBuilder
        Dim lngCnt As Int64 = 0
        For lngCnt = 0 To strWord.Length - 1
            '引数の文字列をCSV形式に変換するとき、「,」を含む場合は「"」で括る。
            Dim bolEnclosedQuotes As Boolean '引数の内容を括るか括らないか
            '２段構えで文字列を渡している
            bolEnclosedQuotes = strWord(lngCnt).IndexOf("""") > -1 OrElse
                                strWord(lngCnt).IndexOf(",") > -1 OrElse
                                strWord(lngCnt).IndexOf(Environment.NewLine) > -1
            '引数の内容に「"」がある場合は、「"」を2つ重ねる必要がある
            strWord(lngCnt) = strWord(lngCnt).Replace("""", """""")
            '↓２段構えのうち最初の括り
            If bolEnclosedQuotes = True Then strCsvWord.Append("""")
            '↓２段構えのうち文字列を渡す
            strCsvWord.Append(strWord(lngCnt))
            '↓２段構えのうち２つ目の括り
            If bolEnclosedQuotes Then strCsvWord.Append("""")
            ' No comma follows the last field, so a single-field array yields just that field.
            If lngCnt < strWord.Length - 1 Then strCsvWord.Append(",")
        Next
        Return strCsvWord.ToString
    End Function
#End Region

End Class
