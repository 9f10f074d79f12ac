''' <summary>
''' Markup tokens for the tagged documents. Constants ending in SL hold only the "&lt;" and the
''' name, with no closing "&gt;", so they also match a tag that carries attributes, as in "&lt;TABLE
''' COLWIDTH=...&gt;". The S and E constants are complete start and end tags. The Prop...Eq
''' constants include the "=", so the value begins right after them: in "TL=3" the text after "TL="
''' is "3". FOTTER is spelled as the documents spell it, so changing the spelling here would stop
''' those tags and the FOTTER= property from matching. gcZGT and gcZLT are full-width characters and
''' never equal gcGT or gcLT. gcYen holds a backslash; the summary shows a yen sign because Japanese
''' fonts draw the backslash that way. gcTagProtectSAndPreSL matches a PROTECT tag followed directly
''' by a PRE tag, with no space between them.
''' </summary>
Module MdlConst

    ''' <summary> exe </summary>
    Public Const gcExe As String = "exe"

    ''' <summary> ￥ </summary>
    Public Const gcYen As String = "\"

    ''' <summary> . </summary>
    Public Const gcDot As String = "."

    ''' <summary> , </summary>
    Public Const gcComma As String = ","

    ''' <summary> = </summary>
    Public Const gcEQ As String = "="

    ''' <summary> > </summary>
    Public Const gcGT As String = ">"

    ''' <summary> &lt; </summary>
    Public Const gcLT As String = "<"

    ''' <summary> ＞ </summary>
    Public Const gcZGT As String = "＞"

    ''' <summary> ＜ </summary>
    Public Const gcZLT As String = "＜"

    ''' <summary> ポイント </summary>
    Public Const gcPt As String = "pt"

    ''' <summary> HEADER </summary>
    Public Const gcNamHeader As String = "HEADER"

    ''' <summary> LOOP </summary>
    Public Const gcNamLoop As String = "LOOP"

    ''' <summary> FOTTER </summary>
    Public Const gcNamFotter As String = "FOTTER"

    ''' <summary> /TABLE </summary>
    Public Const gcNamTableE As String = "/TABLE"

    ''' <summary> LEFT </summary>
    Public Const gcNamLeft As String = "LEFT"

    ''' <summary> RIGHT </summary>
    Public Const gcNamRight As String = "RIGHT"

    ''' <summary> CENTER </summary>
    Public Const gcNamCenter As String = "CENTER"

    ''' <summary> BASEFONT </summary>
    Public Const gcTagBaseFontSL As String = "<BASEFONT"

    ''' <summary> PAPER </summary>
    Public Const gcTagPaperSL As String = "<PAPER"

    ''' <summary> OUTLINE </summary>
    Public Const gcTagOutLineSL As String = "<OUTLINE"

    ''' <summary> TABLE </summary>
    Public Const gcTagTableSL As String = "<TABLE"

    ''' <summary> MATH </summary>
    Public Const gcTagMathSL As String = "<MATH"

    ''' <summary> PROTECT </summary>
    Public Const gcTagProtectSL As String = "<PROTECT"

    ''' <summary> /PROTECT </summary>
    Public Const gcTagProtectEL As String = "</PROTECT"

    ''' <summary> PROTECTPRE </summary>
    Public Const gcTagProtectSAndPreSL As String = "<PROTECT><PRE"

    ''' <summary> &lt;BR&gt; </summary>
    Public Const gcTagBrS As String = "<BR>"

    ''' <summary> &lt;OUTLINE&gt; </summary>
    Public Const gcTagOutLineS As String = "<OUTLINE>"

    ''' <summary> &lt;/OUTLINE&gt; </summary>
    Public Const gcTagOutLineE As String = "</OUTLINE>"

    ''' <summary> HEADER </summary>
    Public Const gcTagHeaderS As String = "<HEADER>"

    ''' <summary> /HEADER </summary>
    Public Const gcTagHeaderE As String = "</HEADER>"

    ''' <summary> LOOP </summary>
    Public Const gcTagLoopS As String = "<LOOP>"

    ''' <summary> /LOOP </summary>
    Public Const gcTagLoopE As String = "</LOOP>"

    ''' <summary> /TABLE </summary>
    Public Const gcTagTableE As String = "</TABLE>"

    ''' <summary> SUP </summary>
    Public Const gcTagSupS As String = "<SUP>"

    ''' <summary> /SUP </summary>
    Public Const gcTagSupE As String = "</SUP>"

    ''' <summary> SUB </summary>
    Public Const gcTagSubS As String = "<SUB>"

    ''' <summary> /SUB </summary>
    Public Const gcTagSubE As String = "</SUB>"

    ''' <summary> BOX </summary>
    Public Const gcTagBoxS As String = "<BOX>"

    ''' <summary> /BOX </summary>
    Public Const gcTagBoxE As String = "</BOX>"

    ''' <summary> &lt;/MATH&gt; </summary>
    Public Const gcTagMathE As String = "</MATH>"

    ''' <summary> &lt;OVER&gt; </summary>
    Public Const gcTagOverS As String = "<OVER>"

    ''' <summary> &lt;LINE&gt; </summary>
    Public Const gcTagLineS As String = "<LINE>"

    ''' <summary> &lt;LEFT&gt; </summary>
    Public Const gcTagLeftS As String = "<LEFT>"

    ''' <summary> &lt;/LEFT&gt; </summary>
    Public Const gcTagLeftE As String = "</LEFT>"

    ''' <summary> &lt;CENTER&gt; </summary>
    Public Const gcTagCenterS As String = "<CENTER>"

    ''' <summary> &lt;/CENTER&gt; </summary>
    Public Const gcTagCenterE As String = "</CENTER>"

    ''' <summary> &lt;RIGHT&gt; </summary>
    Public Const gcTagRightS As String = "<RIGHT>"

    ''' <summary> &lt;/RIGHT&gt; </summary>
    Public Const gcTagRightE As String = "</RIGHT>"

    ''' <summary> &lt;BASEORIENTL&gt; </summary>
    Public Const gcTagBaseOrientPL As String = "<BASEORIENTL>"

    ''' <summary> &lt;BASEORIENTP&gt; </summary>
    Public Const gcTagBaseOrientPS As String = "<BASEORIENTP>"

    ''' <summary> TL </summary>
    Public Const gcPropTl As String = "TL"

    ''' <summary> TD </summary>
    Public Const gcPropTd As String = "TD"

    ''' <summary> TI </summary>
    Public Const gcPropTi As String = "TI"

    ''' <summary> TOH </summary>
    Public Const gcPropToh As String = "TOH"

    ''' <summary> TOF </summary>
    Public Const gcPropTof As String = "TOF"

    ''' <summary> COLWIDTH </summary>
    Public Const gcPropColW As String = "COLWIDTH"

    ''' <summary> HEADER= </summary>
    Public Const gcPropHeaderEq As String = "HEADER="

    ''' <summary> FOTTER= </summary>
    Public Const gcPropFooterEq As String = "FOTTER="

    ''' <summary> COLWIDTH= </summary>
    Public Const gcPropColWeq As String = "COLWIDTH="

    ''' <summary> TL= </summary>
    Public Const gcPropTlEq As String = "TL="

    ''' <summary> TD= </summary>
    Public Const gcPropTdEq As String = "TD="

    ''' <summary> TI= </summary>
    Public Const gcPropTiEq As String = "TI="

    ''' <summary> ROW= </summary>
    Public Const gcPropRowEq As String = "ROW="

    ''' <summary> COL= </summary>
    Public Const gcPropColEq As String = "COL="

    ''' <summary> SROW= </summary>
    Public Const gcPropSRowEq As String = "SROW="

    ''' <summary> EROW= </summary>
    Public Const gcPropERowEq As String = "EROW="

    ''' <summary> SCOL= </summary>
    Public Const gcPropSColEq As String = "SCOL="

    ''' <summary> ECOL= </summary>
    Public Const gcPropEColEq As String = "ECOL="

    ''' <summary> ALIGN= </summary>
    Public Const gcPropAliEq As String = "ALIGN="

End Module
