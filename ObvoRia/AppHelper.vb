' Turns DataTable rows into HTML tables for report sections and returns them as RTF text. Each
' GetResult function returns an empty string for a table with no rows and calls Init to reapply
' the converter settings. It then appends a header row, adds one row per DataRowView of the
' table's DefaultView by filling $ placeholders in an item template with String.Replace, closes
' the table, and hands the HTML to Convert, which sends non-empty strings to Html2Rtf. Html2Rtf
' swaps font names before and after the shared converter runs, maps several RTF font sizes to one,
' and returns Html2Text's regex-cleaned HTML instead when conversion throws. The converter is one
' Shared field, so its settings are common to every caller in the process.
Imports System.Data.Common
Imports System.Data.OleDb
Imports System.Data.sqlclient
Imports System.Security.Cryptography
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Collections.Specialized

''' <summary>
''' Every member is Shared. The only state is the converter field; the templates are rebuilt from
''' literals on each property read.
''' </summary>
Public Class AppHelper

#Region "Fields"

    ''' <summary>
    ''' Created once when the class is first used and reused by every Html2Rtf call. Settings
    ''' written by Init stay on this object between calls, so a change made for one report carries
    ''' into the next unless Init runs again.
    ''' </summary>
    Private Shared WithEvents rtf2 As SautinSoft.HtmlToRtf.Converter = New SautinSoft.HtmlToRtf.Converter

#End Region

#Region "Properties"

    ''' <summary>
    ''' Writes the serial, RTF language, image and table handling and font face onto the shared
    ''' converter. Each GetResult function calls it before Convert. Html2Rtf called on its own uses
    ''' whatever settings the converter last received, or the library defaults if Init has never
    ''' run.
    ''' </summary>
    Public Shared Sub Init()
        rtf2.Serial = "YOUR_SERIAL"

        ' Both this value and the font face below are integers cast into the library's enums, so
        ' the result depends on the underlying numbering of those enums rather than on a named
        ' member.
        rtf2.RtfLanguage = CType(874, SautinSoft.HtmlToRtf.eRtfLanguage)
        rtf2.PreserveHttpImages = True
        ' Every builder in this class emits a table element, so keeping tables is what lets the
        ' report layout survive the conversion.
        rtf2.PreserveTables = True
        rtf2.FontFace = CType(0, SautinSoft.HtmlToRtf.eFontFace)

    End Sub

#End Region


    ''' <summary>
    ''' มาตรฐานผลการเรียนรู้ (ควอไทล์)
    ''' </summary>
    Public Shared Function GetResultQ(kpiID As String, dtCds As DataTable, dtResult As DataTable) As String
        ' Only dtResult is checked for rows here. An empty dtCds still yields output: its view has
        ' no rows, so the result is the header and closing tag alone, converted to RTF.
        If dtResult.Rows.Count = 0 Then Return ""

        ' Init runs only after the emptiness check, so an empty result table never touches the
        ' converter.
        Init()

        ' Sets filter and sort on the caller's own DefaultView, so they remain on dtCds after this
        ' returns and affect any later use of that view. Example: kpiID " 1.2 " becomes the filter
        ' KpiIndex='1.2'.
        If dtCds.Rows.Count <> 0 Then
            dtCds.DefaultView.RowFilter = "KpiIndex='" & kpiID.Trim & "'"
            dtCds.DefaultView.Sort = "IndexID"
        End If

        ' vResult below is this same view object, and the loop replaces this filter for every
        ' criterion row, so afterwards dtResult's DefaultView stays filtered to the last IndexID
        ' visited.
        dtResult.DefaultView.RowFilter = "KpiIndex='" & kpiID.Trim & "'"

        Dim sb As StringBuilder = New StringBuilder()
        sb.AppendLine(HeaderQ)

        Dim vResult As DataView = dtResult.DefaultView

        ' Criteria come out in IndexID order from the sort set above. When dtCds was empty that
        ' sort was skipped, but the loop then has nothing to visit.
        For Each row As DataRowView In dtCds.DefaultView
            ' IndexID is concatenated without quotes, so it must render as a number the filter
            ' expression parses. Example: kpiID "1.2" and IndexID 3 give KpiIndex='1.2' AND
            ' IndexID=3.
            vResult.RowFilter = "KpiIndex='" & kpiID.Trim & "' AND IndexID=" & row("IndexID")
            vResult.Sort = "IndexID"

            ' A criterion with no matching result row produces no table row at all, so the report
            ' lists only criteria that have results.
            If vResult.Count = 0 Then
                Continue For
            End If

            ' Only the first matching row is used; further rows with the same KpiIndex and IndexID
            ' are ignored.
            Dim resultRowQ = vResult.Item(0)
            If resultRowQ Is Nothing Then
                sb.AppendLine(ItemQ.Replace("$CdsName", row("CdsName")).Replace("$IndexID", CInt(row("IndexID"))).Replace("$IsPass", FalseValue).Replace("$CarIsPass", FalseValue).Replace("$ItemResult", "-").Replace("$ItemReff", "-"))
            Else
                ' A checkbox gets "checked" only when its column is not DBNull and equals 1;
                ' AndAlso keeps the comparison from reaching a DBNull. CdsValues drives $IsPass
                ' and AfterCdsValues drives $CarIsPass, which is the first cell of ItemQ. IndexID
                ' passes through CInt, so 3.0 prints as 3. ItemResult is cleaned by Html2Text
                ' before insertion, while ItemReff is inserted as it stands.
                sb.AppendLine(ItemQ.Replace("$CdsName", row("CdsName")).Replace("$IndexID", CInt(row("IndexID"))).Replace("$IsPass", IIf((Not IsDBNull(resultRowQ("CdsValues"))) AndAlso resultRowQ("CdsValues") = 1, TrueValue, FalseValue)).Replace("$CarIsPass", IIf((Not IsDBNull(resultRowQ("AfterCdsValues"))) AndAlso resultRowQ("AfterCdsValues") = 1, TrueValue, FalseValue)).Replace("$ItemResult", Html2Text(resultRowQ("ItemResult"))).Replace("$ItemReff", resultRowQ("ItemReff")))
            End If
        Next

        sb.AppendLine(FooterQ)

        ' The builder always holds at least the header and closing tag, so Convert always takes
        ' its Html2Rtf path here.
        Return Convert(sb.ToString())
    End Function

    ''' <summary>
    ''' มาตรฐานผลการเรียนรู้ (สมศ.59 ประกาศ)
    ''' </summary>
    Public Shared Function GetResultA(kpiID As String, dtCds As DataTable, dtResult As DataTable) As String
        ' dtResult is only checked for rows; every value in this table comes from dtCds.
        If dtResult.Rows.Count = 0 Then Return ""

        Init()

        ' Unlike GetResultQ, the filter is set even when dtCds is empty; an empty view then simply
        ' yields no rows.
        dtCds.DefaultView.RowFilter = "KpiIndex='" & kpiID.Trim & "'"
        dtCds.DefaultView.Sort = "IndexID"

        Dim sb As StringBuilder = New StringBuilder()
        sb.AppendLine(HeaderA)

        ' Rows of dtCds for the one KPI appear in IndexID order, and no lookup into dtResult
        ' happens here.
        For Each row As DataRowView In dtCds.DefaultView
            If IsDBNull(row) Then Continue For
            ' Two sentinel values select text instead of a number: DBNull or exactly -0.000001
            ' prints "-", and exactly -0.000002 prints an empty cell. Other values are formatted
            ' with "#,###,###,###.###", so 1234.5 becomes "1,234.5", 0.25 becomes ".25" and 0
            ' becomes an empty string, since a format made only of # digits writes nothing for
            ' zero.
            Dim val = If(IsDBNull(row("CdsValues")) OrElse row("CdsValues") = -0.000001, "-", If(row("CdsValues") = -0.000002, "", CDec(row("CdsValues")).ToString("#,###,###,###.###")))
            ' For CdsProcessValue any value at or below -0.000001 prints "-", not just the exact
            ' sentinel. IIf evaluates both branches before choosing, so the inner IIf substitutes
            ' 0 for DBNull to keep CDec from throwing even when "-" is the branch returned.
            sb.AppendLine(ItemA.Replace("$CdsName", row("CdsName")).Replace("$CdsValues", val)).Replace("$CdsProcessValue", IIf(IsDBNull(row("CdsProcessValue")) OrElse row("CdsProcessValue") <= -0.000001, "-", CDec(IIf(IsDBNull(row("CdsProcessValue")), 0, row("CdsProcessValue"))).ToString("#,###,###,###.###")))
        Next

        sb.AppendLine(FooterA)

        Return Convert(sb.ToString())
    End Function

    ''' <summary>
    ''' Builds a two-column table from the tname0 and tname1 columns, one table row per row of the
    ''' DefaultView.
    ''' </summary>
    Public Shared Function GetResultTeacherNow(dtTeachernow As DataTable) As String
        If dtTeachernow.Rows.Count = 0 Then Return ""

        Init()

        Dim sb As StringBuilder = New StringBuilder()
        sb.AppendLine(HeaderTeacherNow)

        ' Iterating DefaultView rather than Rows means any RowFilter or Sort the caller left on
        ' the table decides which rows appear and in what order. The same holds for every builder
        ' below.
        For Each row As DataRowView In dtTeachernow.DefaultView
            If IsDBNull(row) Then Continue For
            sb.AppendLine(ItemTeacherNow.Replace("$tname0", row("tname0")).Replace("$tname1", row("tname1")))
        Next

        ' FooterA and FooterQ are the same closing tag; every builder except GetResultQ uses
        ' FooterA.
        sb.AppendLine(FooterA)

        Return Convert(sb.ToString())
    End Function

    ''' <summary>
    ''' Two-column table of the Number and STFNAME columns. Number is inserted as stored, so the
    ''' numbering comes from the data, not from the loop.
    ''' </summary>
    Public Shared Function GetResultTeacherTeach(dtTeacherteach As DataTable) As String
        If dtTeacherteach.Rows.Count = 0 Then Return ""

        Init()

        Dim sb As StringBuilder = New StringBuilder()
        sb.AppendLine(HeaderTeacherTeach)

        For Each row As DataRowView In dtTeacherteach.DefaultView
            If IsDBNull(row) Then Continue For
            sb.AppendLine(ItemTeacherTeach.Replace("$Number", row("Number")).Replace("$STFNAME", row("STFNAME")))
        Next

        sb.AppendLine(FooterA)

        Return Convert(sb.ToString())
    End Function


    ''' <summary>
    ''' Three-column table filled from rowid, CdsName and ItemResult. ItemResult goes in as stored,
    ''' without the Html2Text cleaning that GetResultQ applies.
    ''' </summary>
    Public Shared Function GetResultCurr_kpi13(dtkpi13 As DataTable) As String
        If dtkpi13.Rows.Count = 0 Then Return ""

        Init()

        Dim sb As StringBuilder = New StringBuilder()
        sb.AppendLine(HeaderCurr_kpi13)

        For Each row As DataRowView In dtkpi13.DefaultView
            If IsDBNull(row) Then Continue For
            sb.AppendLine(ItemCurr_kpiid13.Replace("$rowid", row("rowid")).Replace("$CdsName", row("CdsName")).Replace("$ItemResult", row("ItemResult")))
        Next

        sb.AppendLine(FooterA)

        Return Convert(sb.ToString())
    End Function

    ''' <summary>
    ''' The placeholder is $CDSName with capital DS in both the Replace call and
    ''' ItemCurr_Cat2CDSName. String.Replace is case-sensitive, so the two spellings must stay
    ''' identical.
    ''' </summary>
    Public Shared Function GetResultCurr_cat2CDSName(cat2 As DataTable) As String
        If cat2.Rows.Count = 0 Then Return ""

        Init()

        Dim sb As StringBuilder = New StringBuilder()
        sb.AppendLine(HeaderCurr_Cat2CDSName)

        For Each row As DataRowView In cat2.DefaultView
            If IsDBNull(row) Then Continue For
            sb.AppendLine(ItemCurr_Cat2CDSName.Replace("$CDSName", row("CDSName")).Replace("$CdsValues", row("CdsValues")))
        Next

        sb.AppendLine(FooterA)

        Return Convert(sb.ToString())
    End Function

    ''' <summary>
    ''' Two-column table of KpiName and KpiResult. The parameter name cat2 is reused by several
    ''' builders below regardless of the section they render.
    ''' </summary>
    Public Shared Function GetResultCurr_cat2(cat2 As DataTable) As String
        If cat2.Rows.Count = 0 Then Return ""

        Init()

        Dim sb As StringBuilder = New StringBuilder()
        sb.AppendLine(HeaderCurr_Cat2)

        For Each row As DataRowView In cat2.DefaultView
            If IsDBNull(row) Then Continue For
            sb.AppendLine(ItemCurr_Cat2.Replace("$KpiName", row("KpiName")).Replace("$KpiResult", row("KpiResult")))
        Next

        sb.AppendLine(FooterA)

        Return Convert(sb.ToString())
    End Function


    ''' <summary>
    ''' Three-column table of KpiName, TQFresults and TQFCarisPass. The last is inserted as stored
    ''' text rather than mapped to a checkbox as in GetResultQ.
    ''' </summary>
    Public Shared Function GetResultCurr_cat4(cat2 As DataTable) As String
        If cat2.Rows.Count = 0 Then Return ""

        Init()

        Dim sb As StringBuilder = New StringBuilder()
        sb.AppendLine(HeaderCurr_Cat4)

        For Each row As DataRowView In cat2.DefaultView
            If IsDBNull(row) Then Continue For
            sb.AppendLine(ItemCurr_Cat4.Replace("$KpiName", row("KpiName")).Replace("$TQFresults", row("TQFresults")).Replace("$TQFCarisPass", row("TQFCarisPass")))
        Next

        sb.AppendLine(FooterA)

        Return Convert(sb.ToString())
    End Function

    ''' <summary>
    ''' Five columns. CURR_BranchID and subjectname are passed as objects, while the three text
    ''' columns go through ToString, which turns a DBNull into an empty cell.
    ''' </summary>
    Public Shared Function GetResultCurr_cat4NotOpen(cat2 As DataTable) As String
        If cat2.Rows.Count = 0 Then Return ""

        Init()

        Dim sb As StringBuilder = New StringBuilder()
        sb.AppendLine(HeaderCurr_Cat4NotOpen)

        For Each row As DataRowView In cat2.DefaultView
            If IsDBNull(row) Then Continue For
            sb.AppendLine(ItemCurr_Cat4NotOpen.Replace("$CURR_BranchID", row("CURR_BranchID")).Replace("$subjectname", row("subjectname")).Replace("$ResultPeriod", row("ResultPeriod").ToString()).Replace("$Causes", row("Causes").ToString()).Replace("$remedys", row("remedys").ToString()))
        Next

        sb.AppendLine(FooterA)

        Return Convert(sb.ToString())
    End Function

    Public Shared Function GetResultCurr_cat4SubjectResult(cat2 As DataTable) As String
        If cat2.Rows.Count = 0 Then Return ""

        Init()

        Dim sb As StringBuilder = New StringBuilder()
        ' The header's grade columns run in the same order as the cells of
        ' ItemCurr_Cat4SubjectResult, thirty columns in each. Adding or moving a grade therefore
        ' means editing both strings as well as the Replace chain below.
        sb.AppendLine(HeaderCurr_SubjectResult)

        For Each row As DataRowView In cat2.DefaultView
            If IsDBNull(row) Then Continue For
            ' Each Replace call runs over the whole template in chain order. A placeholder that is
            ' the start of a longer one therefore has to be replaced after the longer ones. That
            ' is why $ResultG_AU, $ResultG_Aplus and $ResultG_Aminus come before $ResultG_A (and
            ' the plus and minus of B, C and D before B, C and D), $ResultG_PD before $ResultG_P,
            ' $ResultG_TR before $ResultG_T, and $ResultG_IP before $ResultG_I. Done the other way
            ' round, "$ResultG_Aplus" would become the A count followed by the literal text "plus".
            ' Every column here goes through ToString, so a DBNull count prints as an empty cell.
            sb.AppendLine(ItemCurr_Cat4SubjectResult.Replace("$CURR_BranchID", row("CURR_BranchID").ToString()).Replace("$subjectname", row("subjectname").ToString()).Replace("$ResultPeriod", row("ResultPeriod").ToString()).Replace("$ResultG_AU", row("ResultG_AU").ToString()).Replace("$ResultG_IP", row("ResultG_IP").ToString()).Replace("$ResultG_TR", row("ResultG_TR").ToString()).Replace("$ResultG_Aplus", row("ResultG_Aplus").ToString()).Replace("$ResultG_Aminus", row("ResultG_Aminus").ToString()).Replace("$ResultG_A", row("ResultG_A").ToString()).Replace("$ResultG_Bplus", row("ResultG_Bplus").ToString()).Replace("$ResultG_Bminus", row("ResultG_Bminus").ToString()).Replace("$ResultG_B", row("ResultG_B").ToString()).Replace("$ResultG_Cplus", row("ResultG_Cplus").ToString()).Replace("$ResultG_Cminus", row("ResultG_Cminus").ToString()).Replace("$ResultG_C", row("ResultG_C").ToString()).Replace("$ResultG_Dplus", row("ResultG_Dplus").ToString()).Replace("$ResultG_Dminus", row("ResultG_Dminus").ToString()).Replace("$ResultG_D", row("ResultG_D").ToString()).Replace("$ResultG_F", row("ResultG_F").ToString()).Replace("$ResultG_S", row("ResultG_S").ToString()).Replace("$ResultG_U", row("ResultG_U").ToString()).Replace("$ResultG_V", row("ResultG_V").ToString()).Replace("$ResultG_W", row("ResultG_W").ToString()).Replace("$ResultG_I", row("ResultG_I").ToString()).Replace("$ResultG_PD", row("ResultG_PD").ToString()).Replace("$ResultG_P", row("ResultG_P").ToString()).Replace("$ResultG_T", row("ResultG_T").ToString()).Replace("$Totalregist", row("Totalregist").ToString()).Replace("$totalPass", row("totalPass").ToString()).Replace("$ResultG_E", row("ResultG_E").ToString()))
        Next

        sb.AppendLine(FooterA)

        Return Convert(sb.ToString())
    End Function


    ''' <summary>
    ''' Four columns. Every value goes through ToString, so DBNull counts and texts print as empty
    ''' cells.
    ''' </summary>
    Public Shared Function GetResultCurr_cat4vocation(cat2 As DataTable) As String
        If cat2.Rows.Count = 0 Then Return ""

        Init()

        Dim sb As StringBuilder = New StringBuilder()
        sb.AppendLine(HeaderCurr_Cat4vocation)

        For Each row As DataRowView In cat2.DefaultView
            If IsDBNull(row) Then Continue For
            sb.AppendLine(ItemCurr_Cat4vocation.Replace("$ActivityName", row("ActivityName").ToString()).Replace("$TeacherNum", row("TeacherNum").ToString()).Replace("$StaffNum", row("StaffNum").ToString()).Replace("$Summary", row("Summary").ToString()))
        Next

        sb.AppendLine(FooterA)

        Return Convert(sb.ToString())
    End Function


    ''' <summary>
    ''' Two-column table of criticizeFromEva and commentFromteacher. GetResultCurr_Cat6Summary2
    ''' reuses this header with the suffixed columns.
    ''' </summary>
    Public Shared Function GetResultCurr_Cat6Summary(cat6 As DataTable) As String
        If cat6.Rows.Count = 0 Then Return ""

        Init()

        Dim sb As StringBuilder = New StringBuilder()
        sb.AppendLine(HeaderCurr_Cat6Summary)

        For Each row As DataRowView In cat6.DefaultView
            If IsDBNull(row) Then Continue For
            sb.AppendLine(ItemCurr_Cat6Summary.Replace("$criticizeFromEva", row("criticizeFromEva").ToString()).Replace("$commentFromteacher", row("commentFromteacher").ToString()))
        Next

        sb.AppendLine(FooterA)

        Return Convert(sb.ToString())
    End Function

    ''' <summary>
    ''' Appends no header row. Each DataRowView contributes its suggestionToChange text as one line,
    ''' and FooterA follows the last line. Any HTML in that text reaches the converter unchanged.
    ''' </summary>
    Public Shared Function GetResultCurr_Cat6suggestionToChange(cat6 As DataTable) As String
        If cat6.Rows.Count = 0 Then Return ""

        Init()

        Dim sb As StringBuilder = New StringBuilder()

        For Each row As DataRowView In cat6.DefaultView
            If IsDBNull(row) Then Continue For
            sb.AppendLine(row("suggestionToChange").ToString())
        Next

        sb.AppendLine(FooterA)

        Return Convert(sb.ToString())
    End Function

    ''' <summary>
    ''' Four columns from Fcplan, datecomplete, UserDo and Result. datecomplete is printed with
    ''' ToString, so its format follows the stored type and, for dates, the current culture.
    ''' </summary>
    Public Shared Function GetResultCurr_Cat8Progress(cat8 As DataTable) As String
        If cat8.Rows.Count = 0 Then Return ""

        Init()

        Dim sb As StringBuilder = New StringBuilder()
        sb.AppendLine(HeaderCurr_Cat8Progress)

        For Each row As DataRowView In cat8.DefaultView
            If IsDBNull(row) Then Continue For
            sb.AppendLine(ItemCurr_Cat8Progress.Replace("$Fcplan", row("Fcplan").ToString()).Replace("$datecomplete", row("datecomplete").ToString()).Replace("$UserDo", row("UserDo").ToString()).Replace("$Result", row("Result").ToString()))
        Next

        sb.AppendLine(FooterA)

        Return Convert(sb.ToString())
    End Function


    ''' <summary>
    ''' Two columns, fullname and resultname, each through ToString.
    ''' </summary>
    Public Shared Function GetResultCurr_Cat9(cat9 As DataTable) As String
        If cat9.Rows.Count = 0 Then Return ""

        Init()

        Dim sb As StringBuilder = New StringBuilder()
        sb.AppendLine(HeaderCurr_Cat9)

        For Each row As DataRowView In cat9.DefaultView
            If IsDBNull(row) Then Continue For
            sb.AppendLine(ItemCurr_Cat9.Replace("$fullname", row("fullname").ToString()).Replace("$resultname", row("resultname").ToString()))
        Next

        sb.AppendLine(FooterA)

        Return Convert(sb.ToString())
    End Function


    ''' <summary>
    ''' Same header as GetResultCurr_Cat8Progress, but it reads the columns with a 2 suffix and
    ''' fills ItemCurr_Cat8Progress2, whose placeholders carry the same suffix.
    ''' </summary>
    Public Shared Function GetResultCurr_Cat8Progress2(cat8 As DataTable) As String
        If cat8.Rows.Count = 0 Then Return ""

        Init()

        Dim sb As StringBuilder = New StringBuilder()
        sb.AppendLine(HeaderCurr_Cat8Progress)

        For Each row As DataRowView In cat8.DefaultView
            If IsDBNull(row) Then Continue For
            sb.AppendLine(ItemCurr_Cat8Progress2.Replace("$Fcplan2", row("Fcplan2").ToString()).Replace("$datecomplete2", row("datecomplete2").ToString()).Replace("$UserDo2", row("UserDo2").ToString()).Replace("$Result2", row("Result2").ToString()))
        Next

        sb.AppendLine(FooterA)

        Return Convert(sb.ToString())
    End Function

    ''' <summary>
    ''' Two columns from facterIN and facterOut, each through ToString.
    ''' </summary>
    Public Shared Function GetResultCurr_Cat7(cat7 As DataTable) As String
        If cat7.Rows.Count = 0 Then Return ""

        Init()

        Dim sb As StringBuilder = New StringBuilder()
        sb.AppendLine(HeaderCurr_Cat7)

        For Each row As DataRowView In cat7.DefaultView
            If IsDBNull(row) Then Continue For
            sb.AppendLine(ItemCurr_Cat7.Replace("$facterIN", row("facterIN").ToString()).Replace("$facterOut", row("facterOut").ToString()))
        Next

        sb.AppendLine(FooterA)

        Return Convert(sb.ToString())
    End Function

    ''' <summary>
    ''' Shares HeaderCurr_Cat6Summary and reads the 2-suffixed columns through
    ''' ItemCurr_Cat6Summary2.
    ''' </summary>
    Public Shared Function GetResultCurr_Cat6Summary2(cat6 As DataTable) As String
        If cat6.Rows.Count = 0 Then Return ""

        Init()

        Dim sb As StringBuilder = New StringBuilder()
        sb.AppendLine(HeaderCurr_Cat6Summary)

        For Each row As DataRowView In cat6.DefaultView
            If IsDBNull(row) Then Continue For
            sb.AppendLine(ItemCurr_Cat6Summary2.Replace("$criticizeFromEva2", row("criticizeFromEva2").ToString()).Replace("$commentFromteacher2", row("commentFromteacher2").ToString()))
        Next

        sb.AppendLine(FooterA)

        Return Convert(sb.ToString())
    End Function

    ''' <summary>
    ''' Three columns from Ass_Notic, Owner_Notic and Plan_Approve.
    ''' </summary>
    Public Shared Function GetResultCurr_cat6opinion(cat5 As DataTable) As String
        If cat5.Rows.Count = 0 Then Return ""

        Init()

        Dim sb As StringBuilder = New StringBuilder()
        sb.AppendLine(HeaderCurr_Cat6opinion)

        For Each row As DataRowView In cat5.DefaultView
            If IsDBNull(row) Then Continue For
            sb.AppendLine(ItemCurr_Cat6opinion.Replace("$Ass_Notic", row("Ass_Notic").ToString()).Replace("$Owner_Notic", row("Owner_Notic").ToString()).Replace("$Plan_Approve", row("Plan_Approve").ToString()))
        Next

        sb.AppendLine(FooterA)

        Return Convert(sb.ToString())
    End Function


    ''' <summary>
    ''' Three columns from Course_problem, Course_Impact and Course_Fix.
    ''' </summary>
    Public Shared Function GetResultCurr_cat5ManageCourse(cat5 As DataTable) As String
        If cat5.Rows.Count = 0 Then Return ""

        Init()

        Dim sb As StringBuilder = New StringBuilder()
        sb.AppendLine(HeaderCurr_Cat5ManageCourse)

        For Each row As DataRowView In cat5.DefaultView
            If IsDBNull(row) Then Continue For
            sb.AppendLine(ItemCurr_Cat5ManageCourse.Replace("$Course_problem", row("Course_problem").ToString()).Replace("$Course_Impact", row("Course_Impact").ToString()).Replace("$Course_Fix", row("Course_Fix").ToString()))
        Next

        sb.AppendLine(FooterA)

        Return Convert(sb.ToString())
    End Function

    ''' <summary>
    ''' Reads the same column names as GetResultQ's criteria and results but without filtering,
    ''' checkboxes or Html2Text. The table therefore shows every row of the view with its text as
    ''' stored.
    ''' </summary>
    Public Shared Function GetResultCurr_cat4KpiAssessResult(cat2 As DataTable) As String
        If cat2.Rows.Count = 0 Then Return ""

        Init()

        Dim sb As StringBuilder = New StringBuilder()
        sb.AppendLine(HeaderCurr_Cat4KpiAssessResult)

        For Each row As DataRowView In cat2.DefaultView
            If IsDBNull(row) Then Continue For
            sb.AppendLine(ItemCurr_Cat4KpiAssessResult.Replace("$CdsName", row("CdsName").ToString()).Replace("$ItemResult", row("ItemResult").ToString()).Replace("$ItemReff", row("ItemReff").ToString()))
        Next

        sb.AppendLine(FooterA)

        Return Convert(sb.ToString())
    End Function

    ''' <summary>
    ''' Five columns. ResultPeriod is replaced last, which is harmless because no placeholder in
    ''' this template begins with another.
    ''' </summary>
    Public Shared Function GetResultCurr_cat4SubjectEva(cat2 As DataTable) As String
        If cat2.Rows.Count = 0 Then Return ""

        Init()

        Dim sb As StringBuilder = New StringBuilder()
        sb.AppendLine(HeaderCurr_Cat4SubjectEva)

        For Each row As DataRowView In cat2.DefaultView
            If IsDBNull(row) Then Continue For
            sb.AppendLine(ItemCurr_Cat4SubjectEva.Replace("$CURR_BranchID", row("CURR_BranchID")).Replace("$subjectname", row("subjectname")).Replace("$Evapoint", row("Evapoint").ToString()).Replace("$ImprovePlan", row("ImprovePlan").ToString()).Replace("$ResultPeriod", row("ResultPeriod").ToString()))
        Next

        sb.AppendLine(FooterA)

        Return Convert(sb.ToString())
    End Function

    ''' <summary>
    ''' Five columns. None of the placeholders in ItemCurr_Cat4TeachNotAll is a prefix of another,
    ''' so the chain order does not affect the output.
    ''' </summary>
    Public Shared Function GetResultCurr_cat4TeachNotAll(cat2 As DataTable) As String
        If cat2.Rows.Count = 0 Then Return ""

        Init()

        Dim sb As StringBuilder = New StringBuilder()
        sb.AppendLine(HeaderCurr_Cat4TeachNotAll)

        For Each row As DataRowView In cat2.DefaultView
            If IsDBNull(row) Then Continue For
            sb.AppendLine(ItemCurr_Cat4TeachNotAll.Replace("$CURR_BranchID", row("CURR_BranchID")).Replace("$subjectname", row("subjectname")).Replace("$TopicAbsent", row("TopicAbsent").ToString()).Replace("$Causes", row("Causes").ToString()).Replace("$remedys", row("remedys").ToString()))
        Next

        sb.AppendLine(FooterA)

        Return Convert(sb.ToString())
    End Function

    ''' <summary>
    ''' Seven columns, matching the seven header cells, with Mistages and Relates between the term
    ''' and the causes.
    ''' </summary>
    Public Shared Function GetResultCurr_cat4Notnormal(cat2 As DataTable) As String
        If cat2.Rows.Count = 0 Then Return ""

        Init()

        Dim sb As StringBuilder = New StringBuilder()
        sb.AppendLine(HeaderCurr_Cat4Notnormal)

        For Each row As DataRowView In cat2.DefaultView
            If IsDBNull(row) Then Continue For
            sb.AppendLine(ItemCurr_Cat4Notnormal.Replace("$CURR_BranchID", row("CURR_BranchID")).Replace("$subjectname", row("subjectname")).Replace("$ResultPeriod", row("ResultPeriod").ToString()).Replace("$Mistages", row("Mistages").ToString()).Replace("$Relates", row("Relates").ToString()).Replace("$Causes", row("Causes").ToString()).Replace("$remedys", row("remedys").ToString()))
        Next

        sb.AppendLine(FooterA)

        Return Convert(sb.ToString())
    End Function


    ''' <summary>
    ''' The year range decides the shape: yearMax - yearMin + 1 year columns, read from column index
    ''' 2 onward of cat3, both in the header and in each row. Example: yearMin "1" and yearMax "3"
    ''' give three year columns taken from indexes 2, 3 and 4.
    ''' </summary>
    Public Shared Function GetResultCurr_cat3STDstill(cat3 As DataTable, yearMin As String, yearMax As String) As String
        If cat3.Rows.Count = 0 Then Return ""

        Init()

        Dim sb As StringBuilder = New StringBuilder()
        sb.AppendLine(HeaderCurr_Cat3STDstill(cat3, yearMin, yearMax))

        For Each row As DataRowView In cat3.DefaultView
            If IsDBNull(row) Then Continue For
            ' Uses the same range as the header, so each row has as many cells as the header has
            ' columns.
            sb.AppendLine(ItemCurr_Cat3STDstill(row, yearMin, yearMax))
        Next

        sb.AppendLine(FooterA)

        Return Convert(sb.ToString())
    End Function


#Region "Properties"

    ''' <summary>
    ''' Closes the table opened by HeaderQ.
    ''' </summary>
    Public Shared ReadOnly Property FooterQ() As String
        Get
            Return "</table>"
        End Get
    End Property
    ''' <summary>
    ''' Six header cells, one per cell of ItemQ, in the same order.
    ''' </summary>
    Public Shared ReadOnly Property HeaderQ() As String
        Get
            Return " <table border='1' bordercolor='black' cellpadding='4' cellspacing='0' rules='all' style='WIDTH: 650px; BORDER-COLLAPSE: collapse'> <tr style=' WHITE-SPACE: nowrap; FONT-WEIGHT: bold'> <th scope='col' width='50px'> กก.</th> <th scope='col' width='50px'> ตน.</th> <th scope='col' width='50px'> ข้อ</th> <th scope='col' width='150'> เกณฑ์การประเมิน</th> <th scope='col' width='200'> ผลดำเนินงาน</th> <th scope='col' width='200'> หลักฐาน</th> </tr>"
        End Get
    End Property
    ''' <summary>
    ''' $CarIsPass and $IsPass sit inside the input tags, so TrueValue leaves a bare checked
    ''' attribute and FalseValue leaves the tag with only a space. ItemResult and ItemReff each go
    ''' in their own scrolling div.
    ''' </summary>
    Public Shared ReadOnly Property ItemQ() As String
        Get
            Return " <tr class='row2'>" _
                & " <td valign='top' width='50px'>" _
                & " <input type='checkbox' $CarIsPass />" _
                & " </td>" _
                & " <td valign='top' width='50px'>" _
                & " <input type='checkbox' $IsPass />" _
                & " </td>" _
                & " <td valign='top' width='50px'>" _
                & " <span> $IndexID</span></td>" _
                & " <td valign='top' width='150'>" _
                & " <div style='WIDTH: 300px; HEIGHT: 100%; OVERFLOW: auto'>" _
                & " $CdsName" _
                & " </div> </td>" _
                & " <td valign='top' width='200'>" _
                & " <div style='WIDTH: 300px; HEIGHT: 100%; OVERFLOW: auto'> $ItemResult </div> </td>" _
                & " <td valign='top' width='200'>" _
                & " <div style='WIDTH: 300px; HEIGHT: 100%; OVERFLOW: auto'> $ItemReff </div> </td>" _
                & " </tr>"
        End Get
    End Property

    ''' <summary>
    ''' Closing tag shared by every builder except GetResultQ.
    ''' </summary>
    Public Shared ReadOnly Property FooterA() As String
        Get
            Return "</table>"
        End Get
    End Property

    ''' <summary>
    ''' Three headings matching ItemA's cells: the name, then CdsProcessValue, then CdsValues.
    ''' </summary>
    Public Shared ReadOnly Property HeaderA() As String
        Get
            Return " <table border='1' bordercolor='black' width='650px' cellpadding='4' cellspacing='0' rules='all'> <tr> <th scope='col' width='450'> ข้อมูลพื้นฐาน</th> <th scope='col' width='150'> ผลรวมจากคณะ</th> <th scope='col' width='150'> จำนวนยืนยันของสถาบัน</th> </tr>"
        End Get
    End Property
    ''' <summary>
    ''' Two headings matching ItemTeacherNow.
    ''' </summary>
    Public Shared ReadOnly Property HeaderTeacherNow() As String
        Get
            Return " <table border='1' bordercolor='black' width='650px' cellpadding='4' cellspacing='0' rules='all'> <tr> <th scope='col' width='250'> มคอ2</th> <th scope='col' width='250'> ปัจจุบัน</th> </tr>"
        End Get
    End Property
    ''' <summary>
    ''' Two headings matching ItemTeacherTeach: a narrow number column, then the name.
    ''' </summary>
    Public Shared ReadOnly Property HeaderTeacherTeach() As String
        Get
            Return " <table border='1' bordercolor='black' width='650px' cellpadding='4' cellspacing='0' rules='all'> <tr> <th scope='col' width='25'> ที่</th> <th scope='col' width='250'> ชื่ออาจารย์ผู้สอน</th> </tr>"
        End Get
    End Property
    ''' <summary>
    ''' Three headings matching ItemCurr_kpiid13.
    ''' </summary>
    Public Shared ReadOnly Property HeaderCurr_kpi13() As String
        Get
            Return " <table border='1' bordercolor='black' width='650px' cellpadding='4' cellspacing='0' rules='all'> <tr> <th scope='col' width='25'> ที่</th> <th scope='col' width='250'> เกณฑ์การประเมิน</th> <th scope='col' width='250'> ผลการดำเนินงาน</th> </tr>"
        End Get
    End Property
    ''' <summary>
    ''' Two headings matching ItemCurr_Cat2.
    ''' </summary>
    Public Shared ReadOnly Property HeaderCurr_Cat2() As String
        Get
            Return " <table border='1' bordercolor='black' width='650px' cellpadding='4' cellspacing='0' rules='all'> <tr> <th scope='col' width='100'> ตัวบ่งชี้</th> <th scope='col' width='250'> ผลการดำเนินงาน</th> </tr>"
        End Get
    End Property
    ''' <summary>
    ''' Two headings matching ItemCurr_Cat2CDSName.
    ''' </summary>
    Public Shared ReadOnly Property HeaderCurr_Cat2CDSName() As String
        Get
            Return " <table border='1' bordercolor='black' width='650px' cellpadding='4' cellspacing='0' rules='all'> <tr> <th scope='col' width='100'> ข้อมูลพื้นฐาน Commondataset</th> <th scope='col' width='150'> จำนวนยืนยัน</th> </tr>"
        End Get
    End Property
    ''' <summary>
    ''' Seven headings, one per cell of ItemCurr_Cat4Notnormal.
    ''' </summary>
    Public Shared ReadOnly Property HeaderCurr_Cat4Notnormal() As String
        Get
            Return " <table border='1' bordercolor='black' width='650px' cellpadding='4' cellspacing='0' rules='all'> <tr> <th scope='col' width='100'> วิชาเอก/วิทยาเขต</th> <th scope='col' width='250'> รายวิชา</th> <th scope='col' width='250'> ภาคการศึกษา</th> <th scope='col' width='250'> ความผิดปกติ</th> <th scope='col' width='250'> การตรวจสอบ</th> <th scope='col' width='250'> เหตุที่ทำให้ผิดปกติ</th> <th scope='col' width='250'> มาตรการแก้ไข</th> </tr>"
        End Get
    End Property
    ''' <summary>
    ''' Five headings matching ItemCurr_Cat4TeachNotAll.
    ''' </summary>
    Public Shared ReadOnly Property HeaderCurr_Cat4TeachNotAll() As String
        Get
            Return " <table border='1' bordercolor='black' width='650px' cellpadding='4' cellspacing='0' rules='all'> <tr> <th scope='col' width='100'> วิชาเอก/วิทยาเขต</th> <th scope='col' width='200'> รายวิชา</th> <th scope='col' width='150'> หัวข้อที่ขาด</th> <th scope='col' width='250'> สาเหตุที่ไม่เปิดสอน</th> <th scope='col' width='250'> วิธีแก้ไข</th> </tr>"
        End Get
    End Property
    ''' <summary>
    ''' Four headings matching ItemCurr_Cat4vocation. The last column is the widest because it holds
    ''' free text.
    ''' </summary>
    Public Shared ReadOnly Property HeaderCurr_Cat4vocation() As String
        Get
            Return " <table border='1' bordercolor='black' width='650px' cellpadding='4' cellspacing='0' rules='all'> <tr> <th scope='col' width='100'> กิจกรรมที่จัดหรือเข้าร่วม</th> <th scope='col' width='100'> จำนวนอาจารย์</th> <th scope='col' width='100'> จำนวนบุคลากรสายสนับสนุน</th> <th scope='col' width='450'> สรุปข้อคิดเห็น และประโยชน์ที่ผู้เข้าร่วมกิจกรรมได้รับ</th> </tr>"
        End Get
    End Property


    ''' <summary>
    ''' At 950px it is wider than the other tables, because it holds three identity columns,
    ''' twenty-five grade columns and two totals.
    ''' </summary>
    Public Shared ReadOnly Property HeaderCurr_SubjectResult() As String
        Get
            Return " <table border='1' bordercolor='black' width='950px' cellpadding='4' cellspacing='0' rules='all'> <tr> <th scope='col' width='100'> วิชากเอก/วิทยาเขต</th> <th scope='col' width='100'> รหัส ชื่อ วิชา</th> <th scope='col' width='100'> ภาค ปีการศึกษา</th>" + " <th scope='col' width='10'>A+</th> <th scope='col' width='10'>A</th> <th scope='col' width='10'>A-</th> <th scope='col' width='10'>B+</th> <th scope='col' width='10'>B</th> <th scope='col' width='10'>B-</th> <th scope='col' width='10'>C+</th> <th scope='col' width='10'>C</th> <th scope='col' width='10'>C-</th> <th scope='col' width='10'>D+</th> <th scope='col' width='10'>D</th> <th scope='col' width='10'>D-</th> <th scope='col' width='10'>F</th> <th scope='col' width='10'>S</th> <th scope='col' width='10'>U-</th> <th scope='col' width='10'>V</th> <th scope='col' width='10'>W</th> <th scope='col' width='10'>I</th> <th scope='col' width='10'>PD</th> <th scope='col' width='10'>P</th> <th scope='col' width='10'>T</th> <th scope='col' width='10'>E</th> <th scope='col' width='10'>AU</th> <th scope='col' width='10'>IP</th> <th scope='col' width='10'>TR</th> <th scope='col' width='10'>จำนวนนักศึกษาที่ลงทะเบียนเรียน</th> <th scope='col' width='10'>จำนวนนักศึกษาที่สอบผ่าน</th> </tr>"
        End Get
    End Property

    ''' <summary>
    ''' Four headings, shared by GetResultCurr_Cat8Progress and GetResultCurr_Cat8Progress2.
    ''' </summary>
    Public Shared ReadOnly Property HeaderCurr_Cat8Progress() As String
        Get
            Return " <table border='1' bordercolor='black' width='650px' cellpadding='4' cellspacing='0' rules='all'> <tr> <th scope='col' width='200'>แผนดำเนินการ</th> " + "<th scope='col' width='100'>กำหนดเวลาที่แล้วเสร็จ</th> <th scope='col' width='100'>ผู้รับผิดชอบ</th> <th scope='col' width='150'>ความสำเร็จของแผน/เหตุผลที่ไม่สามารถดำเนินการได้สำเร็จ</th> </tr>"
        End Get
    End Property

    ''' <summary>
    ''' Two headings matching ItemCurr_Cat9.
    ''' </summary>
    Public Shared ReadOnly Property HeaderCurr_Cat9() As String
        Get
            Return " <table border='1' bordercolor='black' width='650px' cellpadding='4' cellspacing='0' rules='all'> <tr> <th scope='col' width='100'>ชื่ออาจารย์ประจำหลักสูตร</th> <th scope='col' width='200'>ชื่อผลงาน</th> </tr>"
        End Get
    End Property

    ''' <summary>
    ''' Two headings matching ItemCurr_Cat7.
    ''' </summary>
    Public Shared ReadOnly Property HeaderCurr_Cat7() As String
        Get
            Return " <table border='1' bordercolor='black' width='650px' cellpadding='4' cellspacing='0' rules='all'> <tr> <th scope='col' width='200'> การเปลี่ยนแปลงภายในสถาบัน (ถ้ามี) ที่มีผลกระทบต่อหลักสูตรในช่วง 2 ปีที่ผ่านมา :</th> " + "<th scope='col' width='200'> การเปลี่ยนแปลงภายนอกสถาบัน (ถ้ามี) ที่มีผลกระทบต่อหลักสูตรในช่วง 2 ปีที่ผ่านมา :</th> </tr>"
        End Get
    End Property


    ''' <summary>
    ''' Two headings, shared by GetResultCurr_Cat6Summary and GetResultCurr_Cat6Summary2.
    ''' </summary>
    Public Shared ReadOnly Property HeaderCurr_Cat6Summary() As String
        Get
            Return " <table border='1' bordercolor='black' width='650px' cellpadding='4' cellspacing='0' rules='all'> <tr> <th scope='col' width='200'> ข้อวิพากษ์ที่สำคัญจากผลการประเมิน</th> " + "<th scope='col' width='200'> ข้อคิดเห็นของคณาจารย์ต่อผลการประเมิน</th> </tr>"
        End Get
    End Property

    ''' <summary>
    ''' Three headings matching ItemCurr_Cat6opinion.
    ''' </summary>
    Public Shared ReadOnly Property HeaderCurr_Cat6opinion() As String
        Get
            Return " <table border='1' bordercolor='black' width='650px' cellpadding='4' cellspacing='0' rules='all'> <tr> <th scope='col' width='200'> ข้อคิดเห็นหรือสาระจากผู้ประเมิน</th> " + "<th scope='col' width='200'> ความเห็นของผู้รับผิดชอบหลักสูตร</th> " + "<th scope='col' width='200'> การนำไปดำเนินการวางแผนหรือปรับปรุงหลักสูตร</th> </tr>"
        End Get
    End Property


    ''' <summary>
    ''' Three headings matching ItemCurr_Cat5ManageCourse.
    ''' </summary>
    Public Shared ReadOnly Property HeaderCurr_Cat5ManageCourse() As String
        Get
            Return " <table border='1' bordercolor='black' width='650px' cellpadding='4' cellspacing='0' rules='all'> <tr> <th scope='col' width='200'> ปัญหาในการบริหารหลักสูตร</th> " + "<th scope='col' width='200'> ผลกระทบของปัญหาต่อสัมฤทธิผลตามวัตถุประสงค์ของหลักสูตร</th> " + "<th scope='col' width='200'> แนวทางการป้องกันและแก้ไขปัญหาในอนาคต</th> </tr>"
        End Get
    End Property

    ''' <summary>
    ''' Three headings matching ItemCurr_Cat4KpiAssessResult.
    ''' </summary>
    Public Shared ReadOnly Property HeaderCurr_Cat4KpiAssessResult() As String
        Get
            Return " <table border='1' bordercolor='black' width='650px' cellpadding='4' cellspacing='0' rules='all'> <tr> <th scope='col' width='100'> มาตรฐานผลการเรียนรู้</th> " + "<th scope='col' width='200'> สรุปข้อคิดเห็นของผู้สอนและข้อมูลป้อนกลับจากแหล่งต่างๆ</th> " + "<th scope='col' width='150'> แนวทางแก้ไขปรับปรุง</th> </tr>"
        End Get
    End Property

    ''' <summary>
    ''' Five headings in the order of ItemCurr_Cat4SubjectEva's cells.
    ''' </summary>
    Public Shared ReadOnly Property HeaderCurr_Cat4SubjectEva() As String
        Get
            Return " <table border='1' bordercolor='black' width='650px' cellpadding='4' cellspacing='0' rules='all'> <tr> <th scope='col' width='100'> วิชาเอก/วิทยาเขต</th> " + "<th scope='col' width='200'> รายวิชา</th> " + "<th scope='col' width='150'> ภาคการศึกษา</th> " + "<th scope='col' width='250'> ผลการประเมินโดยนักศึกษา</th> " + "<th scope='col' width='250'> แผนการปรับปรุง</th> </tr>"
        End Get
    End Property

    ''' <summary>
    ''' Five headings matching ItemCurr_Cat4NotOpen.
    ''' </summary>
    Public Shared ReadOnly Property HeaderCurr_Cat4NotOpen() As String
        Get
            Return " <table border='1' bordercolor='black' width='650px' cellpadding='4' cellspacing='0' rules='all'> <tr> <th scope='col' width='100'> วิชาเอก/วิทยาเขต</th> " + "<th scope='col' width='200'> รายวิชา</th> " + "<th scope='col' width='150'> ภาคการศึกษา</th> " + "<th scope='col' width='250'> เหตุที่ไม่เปิดสอน</th> " + "<th scope='col' width='250'> มาตรการที่ดำเนินการ</th> </tr>"
        End Get
    End Property

    ''' <summary>
    ''' Three headings matching ItemCurr_Cat4.
    ''' </summary>
    Public Shared ReadOnly Property HeaderCurr_Cat4() As String
        Get
            Return " <table border='1' bordercolor='black' width='650px' cellpadding='4' cellspacing='0' rules='all'> <tr> <th scope='col' width='100'> ผลการดำเนินงานตามกรอบมาตรฐานคุณวุฒิ</th> " + "<th scope='col' width='250'> ผลการดำเนินงาน</th> " + "<th scope='col' width='100'> เป็นไป/ไม่เป็นไป ตามเกณฑ์</th> </tr>"
        End Get
    End Property

    ''' <summary>
    ''' Only part of this header is fixed. The year headings are cat3's own column names, so whoever
    ''' builds the table chooses their text.
    ''' </summary>
    Public Shared Function HeaderCurr_Cat3STDstill(cat3 As DataTable, yearMin As String, yearMax As String) As String
        Dim s As String = " <table border='1' bordercolor='black' width='650px' cellpadding='4' cellspacing='0' rules='all'>" +
            "<tr> " +
            "<th scope='col' width='100'> วิชาเอก/วิทยาเขต</th>" +
            " <th scope='col' width='100'>  ปีการศึกษาที่รับเข้า(ตั้งแต่ปีการศึกษาที่เริ่มใช้หลักสูตร)</th>"

        ' yearMin and yearMax must be integer strings that fit Int16. CInt throws on other text,
        ' and the narrowing assignment throws OverflowException above 32767. Column names are read
        ' from cat3 at indexes 2 through 2 + yearMax - yearMin, the columns that
        ' ItemCurr_Cat3STDstill writes.
        Dim YearMin_int As Int16 = CInt(yearMin)
        Dim YearMax_int As Int16 = CInt(yearMax)
        Dim e As Int16
        For e = YearMin_int To YearMax_int
            ' Example: yearMin "1" and yearMax "3" read the names of columns 2, 3 and 4. When
            ' yearMax is below yearMin the loop does not run and only the two fixed headings are
            ' produced. A range wider than cat3's columns makes Columns.Item throw.
            s = s + " <th scope='col' width='100'>" + cat3.Columns.Item(e - YearMin_int + 2).ColumnName + "</th>"
        Next
        ' Only the header row is closed here; the table stays open for the item rows and FooterA.
        s = s + "</tr>"

        Return s
    End Function

    ''' <summary>
    ''' Cells run CdsName, CdsProcessValue, CdsValues, which is the order of HeaderA, not the order
    ''' of the Replace calls that fill them.
    ''' </summary>
    Public Shared ReadOnly Property ItemA() As String
        Get
            Return " <tr class='row2'>" _
                & " <td> $CdsName </td>" _
                & " <td> <span> $CdsProcessValue</span></td>" _
                & " <td> <span> $CdsValues</span> </td>" _
                & " </tr>"
        End Get
    End Property

    ''' <summary>
    ''' Two cells for the tname0 and tname1 columns.
    ''' </summary>
    Public Shared ReadOnly Property ItemTeacherNow() As String
        Get
            Return " <tr class='row2'>" _
                & " <td> $tname0 </td>" _
                & " <td> <span> $tname1</span></td> </tr>"
        End Get
    End Property

    ''' <summary>
    ''' Three cells: the row id, the criterion name and its result text.
    ''' </summary>
    Public Shared ReadOnly Property ItemCurr_kpiid13() As String
        Get
            Return " <tr class='row2'>" _
                & " <td> $rowid </td>" _
                & " <td> <span> $CdsName</span></td>" _
                & " <td> <span> $ItemResult</span></td> </tr>"
        End Get
    End Property

    ''' <summary>
    ''' Two cells: the name and its confirmed value.
    ''' </summary>
    Public Shared ReadOnly Property ItemCurr_Cat2CDSName() As String
        Get
            Return " <tr class='row2'>" _
                & " <td> $CDSName </td>" _
                & " <td> <span> $CdsValues</span></td> </tr>"
        End Get
    End Property

    ''' <summary>
    ''' Two cells: the indicator name and its result.
    ''' </summary>
    Public Shared ReadOnly Property ItemCurr_Cat2() As String
        Get
            Return " <tr class='row2'>" _
                & " <td> $KpiName </td>" _
                & " <td> <span> $KpiResult</span></td> </tr>"
        End Get
    End Property
    ''' <summary>
    ''' Three cells: the indicator, its result and a pass text inserted as stored.
    ''' </summary>
    Public Shared ReadOnly Property ItemCurr_Cat4() As String
        Get
            Return " <tr class='row2'>" _
                & " <td> $KpiName </td>" _
                & " <td> <span> $TQFresults</span></td>" _
                & " <td> <span> $TQFCarisPass</span></td> </tr>"
        End Get
    End Property


    ''' <summary>
    ''' Five cells, in the order of HeaderCurr_Cat4TeachNotAll.
    ''' </summary>
    Public Shared ReadOnly Property ItemCurr_Cat4TeachNotAll() As String
        Get
            Return " <tr class='row2'>" _
                & " <td> $CURR_BranchID</td>" _
                & " <td><span>$subjectname</span></td>" _
                & " <td><span>$TopicAbsent</span></td>" _
                & " <td><span>$Causes</span></td>" _
                & " <td><span>$remedys</span></td> </tr>"
        End Get
    End Property


    ''' <summary>
    ''' Four cells, in the order of HeaderCurr_Cat4vocation.
    ''' </summary>
    Public Shared ReadOnly Property ItemCurr_Cat4vocation() As String
        Get
            Return " <tr class='row2'>" _
                & " <td> $ActivityName</td>" _
                & " <td><span>$TeacherNum</span></td>" _
                & " <td><span>$StaffNum</span></td>" _
                & " <td><span>$Summary</span></td> </tr>"
        End Get
    End Property

    ''' <summary>
    ''' Three cells: problem, impact and fix.
    ''' </summary>
    Public Shared ReadOnly Property ItemCurr_Cat5ManageCourse() As String
        Get
            Return " <tr class='row2'>" _
                & " <td> $Course_problem</td>" _
                & " <td><span>$Course_Impact</span></td>" _
                & " <td><span>$Course_Fix</span></td> </tr>"
        End Get
    End Property

    ''' <summary>
    ''' Two cells, filled by GetResultCurr_Cat6Summary.
    ''' </summary>
    Public Shared ReadOnly Property ItemCurr_Cat6Summary() As String
        Get
            Return " <tr class='row2'>" _
                & " <td> $criticizeFromEva</td>" _
                & " <td><span>$commentFromteacher</span></td> </tr>"
        End Get
    End Property

    ''' <summary>
    ''' Thirty cells in the order of HeaderCurr_SubjectResult, ending with the Totalregist and
    ''' totalPass counts.
    ''' </summary>
    Public Shared ReadOnly Property ItemCurr_Cat4SubjectResult() As String
        Get
            Return " <tr class='row2'>" _
                & " <td>$CURR_BranchID</td>" _
                & " <td>$subjectname</td>" _
                & " <td><span>$ResultPeriod</span></td>" _
                & " <td><span>$ResultG_Aplus</span></td>" _
                & " <td><span>$ResultG_A</span></td>" _
                & " <td><span>$ResultG_Aminus</span></td>" _
                & " <td><span>$ResultG_Bplus</span></td>" _
                & " <td><span>$ResultG_B</span></td>" _
                & " <td><span>$ResultG_Bminus</span></td>" _
                & " <td><span>$ResultG_Cplus</span></td>" _
                & " <td><span>$ResultG_C</span></td>" _
                & " <td><span>$ResultG_Cminus</span></td>" _
                & " <td><span>$ResultG_Dplus</span></td>" _
                & " <td><span>$ResultG_D</span></td>" _
                & " <td><span>$ResultG_Dminus</span></td>" _
                & " <td><span>$ResultG_F</span></td>" _
                & " <td><span>$ResultG_S</span></td>" _
                & " <td><span>$ResultG_U</span></td>" _
                & " <td><span>$ResultG_V</span></td>" _
                & " <td><span>$ResultG_W</span></td>" _
                & " <td><span>$ResultG_I</span></td>" _
                & " <td><span>$ResultG_PD</span></td>" _
                & " <td><span>$ResultG_P</span></td>" _
                & " <td><span>$ResultG_T</span></td>" _
                & " <td><span>$ResultG_E</span></td>" _
                & " <td><span>$ResultG_AU</span></td>" _
                & " <td><span>$ResultG_IP</span></td>" _
                & " <td><span>$ResultG_TR</span></td>" _
                & " <td><span>$Totalregist</span></td>" _
                & " <td><span>$totalPass</span></td>" _
                & " </tr>"
        End Get
    End Property


    ''' <summary>
    ''' Two cells: a name and a work title.
    ''' </summary>
    Public Shared ReadOnly Property ItemCurr_Cat9() As String
        Get
            Return " <tr class='row2'>" _
                & " <td> $fullname</td>" _
                & " <td><span>$resultname</span></td> </tr>"
        End Get
    End Property


    ''' <summary>
    ''' Four cells filled by GetResultCurr_Cat8Progress.
    ''' </summary>
    Public Shared ReadOnly Property ItemCurr_Cat8Progress() As String
        Get
            Return " <tr class='row2'>" _
                & " <td> $Fcplan</td>" _
                & " <td><span>$datecomplete</span></td>" _
                & " <td><span>$UserDo</span></td>" _
                & " <td><span>$Result</span></td> </tr>"
        End Get
    End Property

    ''' <summary>
    ''' Same layout as ItemCurr_Cat8Progress. Every placeholder carries the 2 suffix, so only
    ''' GetResultCurr_Cat8Progress2's Replace chain fills it.
    ''' </summary>
    Public Shared ReadOnly Property ItemCurr_Cat8Progress2() As String
        Get
            Return " <tr class='row2'>" _
                & " <td> $Fcplan2</td>" _
                & " <td><span>$datecomplete2</span></td>" _
                & " <td><span>$UserDo2</span></td>" _
                & " <td><span>$Result2</span></td> </tr>"
        End Get
    End Property


    ''' <summary>
    ''' Two cells: internal and external factors.
    ''' </summary>
    Public Shared ReadOnly Property ItemCurr_Cat7() As String
        Get
            Return " <tr class='row2'>" _
                & " <td> $facterIN</td>" _
                & " <td><span>$facterOut</span></td> </tr>"
        End Get
    End Property

    ''' <summary>
    ''' Same layout as ItemCurr_Cat6Summary with 2-suffixed placeholders.
    ''' </summary>
    Public Shared ReadOnly Property ItemCurr_Cat6Summary2() As String
        Get
            Return " <tr class='row2'>" _
                & " <td> $criticizeFromEva2</td>" _
                & " <td><span>$commentFromteacher2</span></td> </tr>"
        End Get
    End Property


    ''' <summary>
    ''' Three cells in the order of HeaderCurr_Cat6opinion.
    ''' </summary>
    Public Shared ReadOnly Property ItemCurr_Cat6opinion() As String
        Get
            Return " <tr class='row2'>" _
                & " <td> $Ass_Notic</td>" _
                & " <td><span>$Owner_Notic</span></td>" _
                & " <td><span>$Plan_Approve</span></td> </tr>"
        End Get
    End Property

    ''' <summary>
    ''' Three cells: criterion name, result text and its reference text.
    ''' </summary>
    Public Shared ReadOnly Property ItemCurr_Cat4KpiAssessResult() As String
        Get
            Return " <tr class='row2'>" _
                & " <td> $CdsName</td>" _
                & " <td><span>$ItemResult</span></td>" _
                & " <td><span>$ItemReff</span></td> </tr>"
        End Get
    End Property

    ''' <summary>
    ''' Five cells: branch, subject, term, evaluation and plan.
    ''' </summary>
    Public Shared ReadOnly Property ItemCurr_Cat4SubjectEva() As String
        Get
            Return " <tr class='row2'>" _
                & " <td> $CURR_BranchID</td>" _
                & " <td><span>$subjectname</span></td>" _
                & " <td><span>$ResultPeriod</span></td>" _
                & " <td><span>$Evapoint</span></td>" _
                & " <td><span>$ImprovePlan</span></td> </tr>"
        End Get
    End Property

    ''' <summary>
    ''' Five cells in the order of HeaderCurr_Cat4NotOpen.
    ''' </summary>
    Public Shared ReadOnly Property ItemCurr_Cat4NotOpen() As String
        Get
            Return " <tr class='row2'>" _
                & " <td> $CURR_BranchID </td>" _
                & " <td><span>$subjectname</span></td>" _
                & " <td><span>$ResultPeriod</span></td>" _
                & " <td><span>$Causes</span></td>" _
                & " <td><span>$remedys</span></td> </tr>"
        End Get
    End Property

    ''' <summary>
    ''' Seven cells in the order of HeaderCurr_Cat4Notnormal.
    ''' </summary>
    Public Shared ReadOnly Property ItemCurr_Cat4Notnormal() As String
        Get
            Return " <tr class='row2'>" _
                & " <td> $CURR_BranchID </td>" _
                & " <td><span>$subjectname</span></td>" _
                & " <td><span>$ResultPeriod</span></td>" _
                & " <td><span>$Mistages</span></td>" _
                & " <td><span>$Relates</span></td>" _
                & " <td><span>$Causes</span></td>" _
                & " <td><span>$remedys</span></td> </tr>"
        End Get
    End Property

    ''' <summary>
    ''' Builds the row directly from column positions instead of a template: columns 0 and 1 first,
    ''' then one cell per year. The header uses cat3's column names while this reads by index, so
    ''' both rely on the same column layout of cat3.
    ''' </summary>
    Public Shared Function ItemCurr_Cat3STDstill(Drow As DataRowView, yearMin As String, yearMax As String) As String
        Dim s As String = " <tr class='row2'>"
        s = s & " <td>" & Drow(0) & " </td>" _
              & " <td>" & " <span>" & Drow(1) & " </span></td>"

        Dim YearMin_int As Int16 = CInt(yearMin)
        Dim YearMax_int As Int16 = CInt(yearMax)
        ' col is the number of year columns minus one, so 0 To col yields col + 1 cells, the same
        ' count as the header loop. If yearMax is below yearMin, col is negative and no year cells
        ' are added.
        Dim col As Int16 = YearMax_int - YearMin_int

        ' Index 2 skips the two fixed columns written above.
        Dim n As Int16 = 2
        For e As Int16 = 0 To col
            s = s & "  <td>" & Drow(n) & " </td>"
            n = n + 1
        Next

        s = s + " </tr>"

        Return s
    End Function


    Public Shared ReadOnly Property ItemTeacherTeach() As String
        Get
            Return " <tr class='row2'>" _
                & " <td> $Number </td>" _
                & " <td> <span> $STFNAME</span></td> </tr>"
        End Get
    End Property


    ''' <summary>
    ''' Inserted into ItemQ's input tags to tick a box.
    ''' </summary>
    Public Shared ReadOnly Property TrueValue() As String
        Get
            Return "checked"
        End Get
    End Property
    ''' <summary>
    ''' Empty, so an unticked box gets no attribute.
    ''' </summary>
    Public Shared ReadOnly Property FalseValue() As String
        Get
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Nothing returns "", a non-empty String goes through Html2Rtf, an empty String returns "",
    ''' and any other type is returned as CStr without conversion. Example: Convert(5) returns "5".
    ''' </summary>
    Public Shared Function Convert(obj As Object) As String
        If obj Is Nothing Then
            Return ""
        End If

        ' Checks the runtime type code, so only an actual String reaches Html2Rtf.
        If Type.GetTypeCode(obj.GetType()) = TypeCode.String Then
            If obj.ToString().Length > 0 Then
                Return Html2Rtf(CStr(obj))
            Else
                Return ""
            End If
        End If

        Return CStr(obj)
    End Function
#End Region

#Region "Functions"

    ''' <summary>
    ''' Strips Office-style markup from HTML with fixed substring removals followed by a list of
    ''' regexes. Other tags, such as table cells and line breaks, stay in place. GetResultQ uses it
    ''' on ItemResult, and Html2Rtf falls back to it when conversion throws.
    ''' </summary>
    Public Shared Function Html2Text(html As String) As String
        Dim strList As New StringCollection()
        strList.Add("<!--(\w|\W)+?-->")
        strList.Add("<title>(\w|\W)+?</title>")
        strList.Add("\s?class=\w+")
        strList.Add("\s+style='[^']+'")
        ' Each tag name is followed by [^>]*?, so the name need not end there: a tag whose name
        ' merely begins with one of these, such as <pre> for p, is removed as well. Only the tags
        ' themselves go; their text content stays.
        strList.Add("<(meta|link|/?o:|/?style|/?div|/?st\d|/?head|/?html|body|/?body|/?span|/?p|!\[)[^>]*?>")
        ' Removes tags wrapped around a lone &nbsp;, for example <b>&nbsp;</b>.
        strList.Add("(<[^>]+>)+&nbsp;(</\w+>)+")
        strList.Add("\s+v:\w+=""[^""]+""")
        ' Matches a line feed followed by a carriage return, two or more times. In CRLF text that
        ' needs three breaks in a row: "a\r\n\r\n\r\nb" loses the middle "\n\r\n\r" and becomes
        ' "a\r\nb", while a single blank line is left alone.
        strList.Add("(\n\r){2,}")
        strList.Add("<strong>|</strong>|<strong style")

        ' Plain Replace is case-sensitive, so only these two spellings of each property name are
        ' removed; the regexes below all use IgnoreCase.
        html = html.Replace("text-indent", "")
        html = html.Replace("TEXT-INDENT", "")
        html = html.Replace("mso-list", "")
        html = html.Replace("MSO-LIST", "")
        html = html.Replace("l0 level1 lfo1", "")

        For Each item As String In strList
            ' Patterns apply in list order, each to the output of the one before it.
            html = Regex.Replace(html, item, "", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Next

        Return html
    End Function

    ''' <summary>
    ''' Font names are replaced in the HTML before conversion and in the RTF font table after it, so
    ''' the document ends up set in one font. Replace is case-sensitive, which is why two spellings
    ''' of Ms Sans Serif are listed.
    ''' </summary>
    Public Shared Function Html2Rtf(html As String) As String
        Try

            html = html.Replace("Tahoma", "Cordia New")
            html = html.Replace("Ms Sans Serif", "Cordia New")
            html = html.Replace("ms Sans Serif", "Cordia New")
            html = html.Replace("Times New Roman", "Cordia New")
            html = html.Replace("TH SarabunPSK", "Cordia New")
            html = html.Replace("Comic Sans MS", "Cordia New")

            html = html.Replace("text-indent", "")
            html = html.Replace("TEXT-INDENT", "")
            html = html.Replace("mso-list", "")
            html = html.Replace("MSO-LIST", "")
            html = html.Replace("l0 level1 lfo1", "")


            ' Runs with whatever settings the shared converter holds, normally those just applied
            ' by Init.
            Dim text As String = rtf2.ConvertString(html)
            ' RTF font sizes are in half-points, so each listed size (8, 9, 10, 12, 23 and 24 pt)
            ' becomes \fs28, i.e. 14 pt; sizes not in the list keep their value. Chain order
            ' matters here: "&quot;}" first becomes "Arial Unicode MS;}", and the next Replace
            ' turns that into "Cordia New;}".
            Return text.Replace("\fs16", "\fs28").Replace("\fs18", "\fs28").Replace("\fs20", "\fs28").Replace("\fs24", "\fs28").Replace("\fs48", "\fs28").Replace("\fs46", "\fs28").Replace("&quot;}", "Arial Unicode MS;}").Replace("Arial Unicode MS;", "Cordia New;").Replace("Tahoma;", "Cordia New;").Replace("Angsana New;", "Cordia New;").Replace("Angsana;", "Cordia New;").Replace("Courier New;", "Cordia New;").Replace("Arial;", "Cordia New;")

        Catch
            ' Any exception from the conversion or the replacements returns cleaned HTML, not RTF,
            ' so the caller receives a string in a different format with no signal that the
            ' fallback was taken. The html passed on already carries the font swaps and removals
            ' made above.
            Return Html2Text(html)
        End Try
    End Function
    ''' <summary>
    ''' Turns &lt;BR&gt; and &lt;BR /&gt; in any letter case into CRLF, then turns &amp;nbsp; into a
    ''' space. Other spellings, such as &lt;br/&gt; without the space, are not matched.
    ''' </summary>
    Public Shared Function BR2NL(html As String) As String
        Dim re As New Regex("<BR />|<BR>", RegexOptions.IgnoreCase)

        Return re.Replace(html, NewLine).Replace("&nbsp;", " ")
    End Function


#End Region

#Region "Properties"
    ''' <summary>
    ''' The CRLF pair that BR2NL writes in place of each break tag.
    ''' </summary>
    Public Shared ReadOnly Property NewLine() As String
        Get
            Return vbCrLf
        End Get
    End Property
#End Region

End Class
