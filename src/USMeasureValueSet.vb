' Converts a quantity from one US customary unit to another within a single category (weight,
' liquid volume, dry volume, linear or cooking) and builds display strings for the question and
' the answer. A caller fills OriginalUnit with an abbreviation, a category and a value, sets the
' target abbreviation on ConvertedUnit, chooses RemainderOptions and then calls CalculateSolution.
' CalculateSolution picks a private routine by mode and by the original unit's category, and that
' routine writes the answer into ConvertedUnit.Value. Whole-number routines split the quantity
' into whole target units plus a leftover in the original unit, kept in the Remainder field, while
' decimal routines divide exactly and the result is then rounded to four places. WriteXml and
' ReadXml store the two units in a fixed order inside a valueSet element, and Clone returns a copy
' with its own unit objects.
Option Strict On
Option Explicit On 
Imports System.Xml
Imports System.Xml.XPath


Public Class USMeasureValueSet
    Implements ICloneable
#Region "Fields"

    ''' <summary>
    ''' Leftover of a whole-number conversion, counted in the original unit, for example 5 when 37
    ''' oz becomes 2 lb. Only the whole-number routines assign it, and only in branches that divide;
    ''' CalculateSolution resets it to 0 before each conversion so an old leftover never carries
    ''' over. Being Int32, it holds whole leftovers only.
    ''' </summary>
    Private Remainder As Int32
    ''' <summary>
    ''' Created with New so both unit properties hold objects before a caller assigns any, which
    ''' lets CalculateSolution and WriteXml read them right after construction.
    ''' </summary>
    Private _originalUnit As New MeasuresUnit
    Private _convertedUnit As New MeasuresUnit
    ''' <summary>
    ''' Chooses between the whole-number routines (Remainders and NoRemainders) and the decimal
    ''' routines (DecimalRemainders) in CalculateSolution.
    ''' </summary>
    Private _remainderOptions As USMeasureRemaindersEnumeration
    ''' <summary>
    ''' Both text fields are written only by CalculateSolution or by a caller through the setters;
    ''' changing a unit afterwards leaves them stale until CalculateSolution runs again.
    ''' </summary>
    Private _formattedSolution As String
    Private _formattedQuestion As String

#End Region
#Region "Properties"

    ''' <summary>
    ''' Source of the conversion: CalculateSolution reads its Abbreviation, Category and Value. The
    ''' setter stores the caller's object itself, so later edits the caller makes to that object are
    ''' seen here too. Assigning Nothing makes CalculateSolution throw NullReferenceException on its
    ''' first read of Abbreviation.
    ''' </summary>
    Public Property OriginalUnit() As MeasuresUnit

        Get
            ' Returns the stored object itself, so a caller can set Value or Abbreviation through
            ' this property without assigning it back.
            Return _originalUnit
        End Get

        Set(ByVal value As MeasuresUnit)
            ' Replaces the object outright; the formatted strings are not recalculated here.
            _originalUnit = value
        End Set

    End Property

    ''' <summary>
    ''' Serves as both input and output: its Abbreviation names the target unit, and
    ''' CalculateSolution overwrites its Value with the answer. Its Category is never read, so the
    ''' original unit's category alone chooses the table.
    ''' </summary>
    Public Property ConvertedUnit() As MeasuresUnit

        Get
            ' Returned by reference, so code that reads Value after CalculateSolution sees the
            ' value the conversion wrote.
            Return _convertedUnit
        End Get

        Set(ByVal value As MeasuresUnit)
            ' Replacing the object discards any Value written by an earlier CalculateSolution.
            _convertedUnit = value
        End Set

    End Property

    ''' <summary>
    ''' Read once per CalculateSolution call; a change takes effect only on the next call.
    ''' </summary>
    Public Property RemainderOptions() As USMeasureRemaindersEnumeration

        Get
            ' Returns the stored mode as set, with no check on its range.
            Return _remainderOptions
        End Get

        Set(ByVal value As USMeasureRemaindersEnumeration)
            ' Any enumeration value is accepted here; a value matching none of the three cases in
            ' CalculateSolution skips conversion entirely.
            _remainderOptions = value
        End Set

    End Property

    ''' <summary>
    ''' Answer text such as "2 lb 5 oz", or "No Unit" when the original unit has no abbreviation.
    ''' </summary>
    Public Property FormattedSolution() As String

        Get
            ' Holds whatever the last CalculateSolution call or setter stored; until then it is
            ' Nothing.
            Return _formattedSolution
        End Get

        Set(ByVal value As String)
            ' A value set here is overwritten by the next CalculateSolution call.
            _formattedSolution = value
        End Set

    End Property

    ''' <summary>
    ''' Question text made from the original value and abbreviation, such as "37 oz", or "No Unit"
    ''' when no abbreviation is set.
    ''' </summary>
    Public Property FormattedQuestion() As String

        Get
            ' Like FormattedSolution, Nothing until the first CalculateSolution call or setter.
            Return _formattedQuestion
        End Get

        Set(ByVal value As String)
            ' Overwritten by the next CalculateSolution call, like FormattedSolution.
            _formattedQuestion = value
        End Set

    End Property

#End Region
#Region "Public Methods"

    ''' <summary>
    ''' Computes the converted value and the formatted question and solution.
    ''' </summary>
    Public Sub CalculateSolution()

        ' VB's string "=" treats Nothing and the empty string as equal, so an abbreviation that is
        ' missing or empty both end here. ConvertedUnit.Value is left as it was in that case.
        If OriginalUnit.Abbreviation = String.Empty Then
            ' Both texts get the same marker, so a caller can test either one to detect the
            ' missing-unit case.
            FormattedSolution = "No Unit"
            FormattedQuestion = "No Unit"
            ' Exits before Remainder is reset, but neither string uses it on this path.
            Exit Sub
        End If

        ' Same-unit requests skip the tables and just copy the value. This check runs before the
        ' mode and category are read, so RemainderOptions has no effect here: 3.5 lb to lb gives
        ' 3.5 lb even in whole-number mode.
        If OriginalUnit.Abbreviation = ConvertedUnit.Abbreviation Then
            'Their is nothing to convert.
            ConvertedUnit.Value = OriginalUnit.Value
            ' The value is joined with VB's own string conversion rather than passed through
            ' NumberToCurrentCultureFormat as the question is, so the two texts may show the same
            ' number differently.
            FormattedSolution = ConvertedUnit.Value & " " & ConvertedUnit.Abbreviation
            ' Built the same way as the question at the end of the method, so both exits give the
            ' question in one format.
            FormattedQuestion = Math.Utilities.NumberToCurrentCultureFormat(OriginalUnit.Value) & " " & OriginalUnit.Abbreviation
            ' Returns before Remainder is reset; the stored leftover from an earlier call stays in
            ' the field, though nothing on this path reads it.
            Exit Sub
        End If

        ' Needed because the field outlives each call: branches that multiply and every decimal
        ' routine leave Remainder untouched, so without this reset a leftover from the previous
        ' call would be appended to the new answer.
        Remainder = 0

        ' A RemainderOptions value other than the three handled below runs no routine and no
        ' rounding, yet the formatting at the end still runs on whatever ConvertedUnit.Value
        ' already holds.
        Select Case RemainderOptions

            ' Remainders and NoRemainders take exactly the same path, so both show a leftover
            ' whenever the division leaves one; nothing here drops the remainder for NoRemainders.
            Case USMeasureRemaindersEnumeration.Remainders, USMeasureRemaindersEnumeration.NoRemainders


                ' Dispatches on exact category names; a category matching none of the five runs no
                ' routine, leaving ConvertedUnit.Value unchanged. Liquid Volume and Cooking share
                ' the abbreviations fl oz, c, pt, qt and gal, and Dry Volume reuses pt and qt, so
                ' the category alone decides which table those abbreviations are looked up in.
                Select Case OriginalUnit.Category
                    Case "Weight"
                        ' In each routine an abbreviation pair with no case also leaves
                        ' ConvertedUnit.Value and Remainder unchanged; only pairs listed inside
                        ' the routine produce an answer.
                        GetWeightConversion()
                    Case "Liquid Volume"
                        GetLiquidVolumeConversion()
                    Case "Dry Volume"
                        GetDryVolumeConversion()
                    Case "Linear"
                        GetLinearConversion()
                    Case "Cooking"
                        ' Cooking uses the broadest table, covering eleven units from drop up to
                        ' gal.
                        GetCookingConversion()
                End Select

            ' After the chosen routine divides or multiplies exactly, the value is rounded to 4
            ' decimal places with halves away from zero. For example 1 ft to yd gives 0.3333, 1000
            ' oz to t gives 0.03125 and then 0.0313, and 1 in to mi (about 0.0000158) rounds to 0.
            ' Remainder stays 0 on this path, so no leftover is ever shown.
            Case USMeasureRemaindersEnumeration.DecimalRemainders

                ' Uses the same category names as the whole-number switch above, so both switches
                ' must list a new category for it to work in both modes.
                Select Case OriginalUnit.Category
                    Case "Weight"
                        GetWeightConversionWithDecimals()
                    Case "Liquid Volume"
                        GetLiquidVolumeConversionWithDecimals()
                    Case "Dry Volume"
                        GetDryVolumeConversionWithDecimals()
                    Case "Linear"
                        GetLinearConversionWithDecimals()
                    Case "Cooking"
                        ' An unknown category here still reaches the rounding step, which then
                        ' rounds whatever value ConvertedUnit already held.
                        GetCookingConversionWithDecimals()
                End Select

                'Round the value to 4 digets.
                ConvertedUnit.Value = Decimal.Round(ConvertedUnit.Value, 4, MidpointRounding.AwayFromZero)

        End Select

        ' The question is formatted only after conversion, but it reads OriginalUnit alone, so the
        ' conversion result does not change it.
        FormattedQuestion = Math.Utilities.NumberToCurrentCultureFormat(OriginalUnit.Value) & " " & OriginalUnit.Abbreviation
        ' Formats the answer after rounding, so decimal mode never shows more than four fractional
        ' digits.
        Dim valueString As String = Math.Utilities.NumberToCurrentCultureFormat(ConvertedUnit.Value)
        ' Formatted even when it is 0, though the check below uses it only when the leftover is
        ' non-zero.
        Dim remainderString As String = Math.Utilities.NumberToCurrentCultureFormat(Remainder)

        'Set as a string.. Make sure and remove remained if we aren't looking for them.
        If Remainder = 0 Then
            ' Used when the division is exact, when a multiply branch ran, in decimal mode, or
            ' when no routine matched: 32 oz to lb gives "2 lb", 3 lb to oz gives "48 oz", and 20
            ' fl oz to c in decimal mode gives "2.5 c".
            FormattedSolution = valueString & " " & ConvertedUnit.Abbreviation
        Else
            ' The leftover is labelled with the original unit because the routines count it in
            ' that unit: 37 oz to lb gives 37 \ 16 = 2 and 37 Mod 16 = 5, so the text reads "2 lb
            ' 5 oz". With a negative input both parts carry the sign, since \ truncates toward
            ' zero and Mod keeps the dividend's sign: -37 oz gives "-2 lb -5 oz".
            FormattedSolution = valueString & " " & ConvertedUnit.Abbreviation & " " & remainderString & " " & OriginalUnit.Abbreviation
        End If

    End Sub


#Region "Private Methods"


    ''' <summary>
    ''' Weight table where lb is 16 oz and t is 2000 lb (32000 oz). Going to a larger unit uses
    ''' integer division plus Mod; going to a smaller unit multiplies and leaves Remainder at 0.
    ''' </summary>
    Private Sub GetWeightConversion()
        Select Case OriginalUnit.Abbreviation
            Case "oz"
                Select Case ConvertedUnit.Abbreviation
                    Case "lb"
                        ' Converting the Decimal to Int64 first rounds it to the nearest whole
                        ' number, with halves going to the even neighbour, and then \ discards the
                        ' fraction of the quotient. A value outside the Int64 range throws
                        ' OverflowException here.
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 16, Decimal)
                        ' Mod works on the unrounded Decimal and the result is then rounded to
                        ' Int32, so for whole inputs it is the exact leftover, always smaller than
                        ' the 16 divisor.
                        Remainder = CType(OriginalUnit.Value Mod 16, Int32)
                    Case "t"
                        ' 70000 oz gives 70000 \ 32000 = 2 t, and 70000 Mod 32000 = 6000 oz is
                        ' kept as the leftover.
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 32000, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 32000, Int32)
                End Select
            Case "lb"
                Select Case ConvertedUnit.Abbreviation
                    Case "oz"
                        ' Multiplying keeps any fraction of the input, so 2.5 lb gives 40 oz and
                        ' 2.25 lb gives 36 oz; there is no leftover.
                        ConvertedUnit.Value = OriginalUnit.Value * 16
                    Case "t"
                        ' 4500 lb gives 4500 \ 2000 = 2 t with 500 lb left, shown as "2 t 500 lb".
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 2000, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 2000, Int32)
                End Select
            Case "t"
                Select Case ConvertedUnit.Abbreviation
                    Case "oz"
                        ' A product too large for Decimal throws OverflowException, which
                        ' CalculateSolution does not catch.
                        ConvertedUnit.Value = OriginalUnit.Value * 32000
                    Case "lb"
                        ' 1.5 t gives 3000 lb exactly; a fractional product such as 0.0005 t to lb
                        ' (1 lb) is kept even in whole-number mode.
                        ConvertedUnit.Value = OriginalUnit.Value * 2000
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Liquid table measured in fluid ounces: c is 8, pt 16, qt 32 and gal 128. Each pair divides
    ''' or multiplies by the ratio of those sizes, for example pt to gal by 128 / 16 = 8.
    ''' </summary>
    Private Sub GetLiquidVolumeConversion()
        Select Case OriginalUnit.Abbreviation
            Case "fl oz"
                Select Case ConvertedUnit.Abbreviation
                    Case "c"
                        ' 20 fl oz gives 20 \ 8 = 2 c with 20 Mod 8 = 4 fl oz left over.
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 8, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 8, Int32)
                    Case "pt"
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 16, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 16, Int32)
                    Case "qt"
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 32, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 32, Int32)
                    Case "gal"
                        ' 300 fl oz gives 2 gal (256 fl oz) with 44 fl oz left over.
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 128, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 128, Int32)
                End Select
            Case "c"
                Select Case ConvertedUnit.Abbreviation
                    Case "fl oz"
                        ' Only the smaller-unit direction multiplies; 1.5 c gives 12 fl oz.
                        ConvertedUnit.Value = OriginalUnit.Value * 8
                    Case "pt"
                        ' 5 c gives 2 pt with 1 c left, shown as "2 pt 1 c".
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 2, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 2, Int32)
                    Case "qt"
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 4, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 4, Int32)
                    Case "gal"
                        ' 16 cups make a gallon (128 / 8), so 35 c gives 2 gal with 3 c left.
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 16, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 16, Int32)
                End Select
            Case "pt"
                Select Case ConvertedUnit.Abbreviation
                    Case "fl oz"
                        ConvertedUnit.Value = OriginalUnit.Value * 16
                    Case "c"
                        ConvertedUnit.Value = OriginalUnit.Value * 2
                    Case "qt"
                        ' 7 pt gives 3 qt with 1 pt left.
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 2, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 2, Int32)
                    Case "gal"
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 8, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 8, Int32)
                End Select
            Case "qt"
                Select Case ConvertedUnit.Abbreviation
                    Case "fl oz"
                        ConvertedUnit.Value = OriginalUnit.Value * 32
                    Case "c"
                        ConvertedUnit.Value = OriginalUnit.Value * 4
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value * 2
                    Case "gal"
                        ' 10 qt gives 2 gal with 2 qt left.
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 4, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 4, Int32)
                End Select
            Case "gal"
                Select Case ConvertedUnit.Abbreviation
                    Case "fl oz"
                        ' A gallon is 128 fl oz, the largest factor in this table, so this product
                        ' is the first to overflow for huge inputs.
                        ConvertedUnit.Value = OriginalUnit.Value * 128
                    Case "c"
                        ConvertedUnit.Value = OriginalUnit.Value * 16
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value * 8
                    Case "qt"
                        ' Multiply branches never touch Remainder, so it keeps the 0 set by
                        ' CalculateSolution.
                        ConvertedUnit.Value = OriginalUnit.Value * 4
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Cooking table where every unit is a whole number of drops: pinch 6, ds 12, tsp 96, tbsp 288,
    ''' fl oz 576, gi 2304, c 4608, pt 9216, qt 18432, gal 73728. Each pair uses the ratio of two of
    ''' these sizes, such as tsp to tbsp by 288 / 96 = 3.
    ''' </summary>
    Private Sub GetCookingConversion()
        Select Case OriginalUnit.Abbreviation
            Case "drop"
                Select Case ConvertedUnit.Abbreviation
                    Case "pinch"
                        ' 20 drops gives 20 \ 6 = 3 pinch with 2 drops left.
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 6, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 6, Int32)
                    Case "ds"
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 12, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 12, Int32)
                    Case "tsp"
                        ' 200 drops gives 2 tsp (192 drops) with 8 drops left.
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 96, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 96, Int32)
                    Case "tbsp"
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 288, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 288, Int32)
                    Case "fl oz"
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 576, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 576, Int32)
                    Case "gi"
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 2304, Decimal)
                        ' The leftover can be large here; 5000 drops gives 2 gi with 392 drops
                        ' left, still well within Int32.
                        Remainder = CType(OriginalUnit.Value Mod 2304, Int32)
                    Case "c"
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 4608, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 4608, Int32)
                    Case "pt"
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 9216, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 9216, Int32)
                    Case "qt"
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 18432, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 18432, Int32)
                    Case "gal"
                        ' The largest divisor in the table; any input below 73728 drops gives 0
                        ' gal with the whole input as the leftover, shown as "0 gal 500 drop" for
                        ' 500 drops.
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 73728, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 73728, Int32)
                End Select
            Case "pinch"
                Select Case ConvertedUnit.Abbreviation
                    Case "drop"
                        ' Scales up by the pinch size in drops, so 2.5 pinch gives 15 drops.
                        ConvertedUnit.Value = OriginalUnit.Value * 6
                    Case "ds"
                        ' Two pinches make one ds (12 / 6), so 5 pinch gives 2 ds with 1 pinch
                        ' left.
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 2, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 2, Int32)
                    Case "tsp"
                        ' 16 pinches make a tsp (96 / 6); 35 pinch gives 2 tsp with 3 pinch left.
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 16, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 16, Int32)
                    Case "tbsp"
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 48, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 48, Int32)
                    Case "fl oz"
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 96, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 96, Int32)
                    Case "gi"
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 384, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 384, Int32)
                    Case "c"
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 768, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 768, Int32)
                    Case "pt"
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 1536, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 1536, Int32)
                    Case "qt"
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 3072, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 3072, Int32)
                    Case "gal"
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 12288, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 12288, Int32)
                End Select
            Case "ds"
                Select Case ConvertedUnit.Abbreviation
                    Case "drop"
                        ConvertedUnit.Value = OriginalUnit.Value * 12
                    Case "pinch"
                        ConvertedUnit.Value = OriginalUnit.Value * 2
                    Case "tsp"
                        ' 8 ds make a tsp (96 / 12); 20 ds gives 2 tsp with 4 ds left.
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 8, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 8, Int32)
                    Case "tbsp"
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 24, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 24, Int32)
                    Case "fl oz"
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 48, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 48, Int32)
                    Case "gi"
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 192, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 192, Int32)
                    Case "c"
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 384, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 384, Int32)
                    Case "pt"
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 768, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 768, Int32)
                    Case "qt"
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 1536, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 1536, Int32)
                    Case "gal"
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 6144, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 6144, Int32)
                End Select
            Case "tsp"
                Select Case ConvertedUnit.Abbreviation
                    Case "drop"
                        ' 1 tsp is 96 drops, the reverse of the drop-to-tsp division above; the
                        ' two factors have to stay matched.
                        ConvertedUnit.Value = OriginalUnit.Value * 96
                    Case "pinch"
                        ConvertedUnit.Value = OriginalUnit.Value * 16
                    Case "ds"
                        ConvertedUnit.Value = OriginalUnit.Value * 8
                    Case "tbsp"
                        ' 10 tsp gives 10 \ 3 = 3 tbsp with 1 tsp left.
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 3, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 3, Int32)
                    Case "fl oz"
                        ' 6 tsp make a fluid ounce (576 / 96); 13 tsp gives 2 fl oz with 1 tsp
                        ' left.
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 6, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 6, Int32)
                    Case "gi"
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 24, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 24, Int32)
                    Case "c"
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 48, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 48, Int32)
                    Case "pt"
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 96, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 96, Int32)
                    Case "qt"
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 192, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 192, Int32)
                    Case "gal"
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 768, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 768, Int32)
                End Select
            Case "tbsp"
                Select Case ConvertedUnit.Abbreviation
                    Case "drop"
                        ConvertedUnit.Value = OriginalUnit.Value * 288
                    Case "pinch"
                        ConvertedUnit.Value = OriginalUnit.Value * 48
                    Case "ds"
                        ConvertedUnit.Value = OriginalUnit.Value * 24
                    Case "tsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 3
                    Case "fl oz"
                        ' 2 tbsp make a fluid ounce, so 5 tbsp gives 2 fl oz with 1 tbsp left.
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 2, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 2, Int32)
                    Case "gi"
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 4, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 4, Int32)
                    Case "c"
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 8, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 8, Int32)
                    Case "pt"
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 16, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 16, Int32)
                    Case "qt"
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 32, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 32, Int32)
                    Case "gal"
                        ' Matches the liquid table's fl oz to gal factor because a tbsp is half a
                        ' fluid ounce: 128 tbsp = 64 fl oz = 0.5 gal, so 128 tbsp gives exactly 1
                        ' gal only if the factors agree; here 128 tbsp gives 1 gal.
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 128, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 128, Int32)
                End Select
            Case "fl oz"
                Select Case ConvertedUnit.Abbreviation
                    Case "drop"
                        ' A fluid ounce is 576 drops, so 0.5 fl oz gives 288 drops.
                        ConvertedUnit.Value = OriginalUnit.Value * 576
                    Case "pinch"
                        ConvertedUnit.Value = OriginalUnit.Value * 96
                    Case "ds"
                        ConvertedUnit.Value = OriginalUnit.Value * 48
                    Case "tsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 6
                    Case "tbsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 2
                    Case "gi"
                        ' 4 fl oz make a gi (2304 / 576); 10 fl oz gives 2 gi with 2 fl oz left.
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 4, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 4, Int32)
                    Case "c"
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 8, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 8, Int32)
                    Case "pt"
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 16, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 16, Int32)
                    Case "qt"
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 32, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 32, Int32)
                    Case "gal"
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 128, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 128, Int32)
                End Select
            Case "gi"
                Select Case ConvertedUnit.Abbreviation
                    Case "drop"
                        ConvertedUnit.Value = OriginalUnit.Value * 2304
                    Case "pinch"
                        ConvertedUnit.Value = OriginalUnit.Value * 384
                    Case "ds"
                        ConvertedUnit.Value = OriginalUnit.Value * 192
                    Case "tsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 24
                    Case "tbsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 8
                    Case "fl oz"
                        ConvertedUnit.Value = OriginalUnit.Value * 4
                    Case "c"
                        ' 2 gi make a cup; 5 gi gives 2 c with 1 gi left.
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 2, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 2, Int32)
                    Case "pt"
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 4, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 4, Int32)
                    Case "qt"
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 8, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 8, Int32)
                    Case "gal"
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 32, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 32, Int32)
                End Select
            Case "c"
                Select Case ConvertedUnit.Abbreviation
                    Case "drop"
                        ConvertedUnit.Value = OriginalUnit.Value * 4608
                    Case "pinch"
                        ConvertedUnit.Value = OriginalUnit.Value * 768
                    Case "ds"
                        ConvertedUnit.Value = OriginalUnit.Value * 384
                    Case "tsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 48
                    Case "tbsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 16
                    Case "fl oz"
                        ConvertedUnit.Value = OriginalUnit.Value * 8
                    Case "gi"
                        ConvertedUnit.Value = OriginalUnit.Value * 2
                    Case "pt"
                        ' These cup, pint, quart and gallon factors match the liquid table, so a
                        ' request gets the same answer under either category.
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 2, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 2, Int32)
                    Case "qt"
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 4, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 4, Int32)
                    Case "gal"
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 16, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 16, Int32)
                End Select
            Case "pt"
                Select Case ConvertedUnit.Abbreviation
                    Case "drop"
                        ConvertedUnit.Value = OriginalUnit.Value * 9216
                    Case "pinch"
                        ConvertedUnit.Value = OriginalUnit.Value * 1536
                    Case "ds"
                        ConvertedUnit.Value = OriginalUnit.Value * 768
                    Case "tsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 96
                    Case "tbsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 32
                    Case "fl oz"
                        ConvertedUnit.Value = OriginalUnit.Value * 16
                    Case "gi"
                        ' A pint is 4 gi (9216 / 2304).
                        ConvertedUnit.Value = OriginalUnit.Value * 4
                    Case "c"
                        ConvertedUnit.Value = OriginalUnit.Value * 2
                    Case "qt"
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 2, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 2, Int32)
                    Case "gal"
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 8, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 8, Int32)
                End Select
            Case "qt"
                Select Case ConvertedUnit.Abbreviation
                    Case "drop"
                        ConvertedUnit.Value = OriginalUnit.Value * 18432
                    Case "pinch"
                        ConvertedUnit.Value = OriginalUnit.Value * 3072
                    Case "ds"
                        ConvertedUnit.Value = OriginalUnit.Value * 1536
                    Case "tsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 192
                    Case "tbsp"
                        ' A quart is 64 tbsp (18432 / 288).
                        ConvertedUnit.Value = OriginalUnit.Value * 64
                    Case "fl oz"
                        ConvertedUnit.Value = OriginalUnit.Value * 32
                    Case "gi"
                        ConvertedUnit.Value = OriginalUnit.Value * 8
                    Case "c"
                        ConvertedUnit.Value = OriginalUnit.Value * 4
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value * 2
                    Case "gal"
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 4, Decimal)
                        ' 9 qt gives 2 gal with 1 qt left.
                        Remainder = CType(OriginalUnit.Value Mod 4, Int32)
                End Select
            Case "gal"
                Select Case ConvertedUnit.Abbreviation
                    Case "drop"
                        ConvertedUnit.Value = OriginalUnit.Value * 73728
                    Case "pinch"
                        ConvertedUnit.Value = OriginalUnit.Value * 12288
                    Case "ds"
                        ConvertedUnit.Value = OriginalUnit.Value * 6144
                    Case "tsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 768
                    Case "tbsp"
                        ' A gallon is 256 tbsp (73728 / 288); 0.5 gal gives 128 tbsp.
                        ConvertedUnit.Value = OriginalUnit.Value * 256
                    Case "fl oz"
                        ConvertedUnit.Value = OriginalUnit.Value * 128
                    Case "gi"
                        ConvertedUnit.Value = OriginalUnit.Value * 32
                    Case "c"
                        ConvertedUnit.Value = OriginalUnit.Value * 16
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value * 8
                    Case "qt"
                        ' The last multiply branch; like the others it leaves Remainder at 0.
                        ConvertedUnit.Value = OriginalUnit.Value * 4
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Dry table measured in pints: qt is 2, pk 16 and bu 64. The category string, not the
    ''' abbreviation, keeps these pt and qt apart from the liquid ones.
    ''' </summary>
    Private Sub GetDryVolumeConversion()
        Select Case OriginalUnit.Abbreviation
            Case "pt"
                Select Case ConvertedUnit.Abbreviation
                    Case "qt"
                        ' 5 pt gives 2 qt with 1 pt left.
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 2, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 2, Int32)
                    Case "pk"
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 16, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 16, Int32)
                    Case "bu"
                        ' 100 pt gives 1 bu with 36 pt left.
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 64, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 64, Int32)
                End Select
            Case "qt"
                Select Case ConvertedUnit.Abbreviation
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value * 2
                    Case "pk"
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 8, Decimal)
                        ' 8 qt make a pk (16 / 2); 20 qt gives 2 pk with 4 qt left.
                        Remainder = CType(OriginalUnit.Value Mod 8, Int32)
                    Case "bu"
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 32, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 32, Int32)
                End Select
            Case "pk"
                Select Case ConvertedUnit.Abbreviation
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value * 16
                    Case "qt"
                        ConvertedUnit.Value = OriginalUnit.Value * 8
                    Case "bu"
                        ' 10 pk gives 2 bu with 2 pk left.
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 4, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 4, Int32)
                End Select
            Case "bu"
                Select Case ConvertedUnit.Abbreviation
                    Case "pt"
                        ' 1.5 bu gives 96 pt; the product keeps the fraction of the input.
                        ConvertedUnit.Value = OriginalUnit.Value * 64
                    Case "qt"
                        ConvertedUnit.Value = OriginalUnit.Value * 32
                    Case "pk"
                        ConvertedUnit.Value = OriginalUnit.Value * 4
                    Case "bu"
                        'NA
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Linear table measured in inches: ft 12, yd 36, rd 198 and mi 63360. Pairs whose ratio is not
    ''' whole (ft and yd with rd) go through Double arithmetic instead of integer division.
    ''' </summary>
    Private Sub GetLinearConversion()
        Select Case OriginalUnit.Abbreviation
            Case "in"
                Select Case ConvertedUnit.Abbreviation
                    Case "ft"
                        ' 40 in gives 3 ft with 4 in left.
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 12, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 12, Int32)
                    Case "yd"
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 36, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 36, Int32)
                    Case "rd"
                        ' 400 in gives 2 rd (396 in) with 4 in left.
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 198, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 198, Int32)
                    Case "mi"
                        ' 70000 in gives 1 mi with 6640 in left; the leftover is below 63360, so
                        ' it fits in Int32.
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 63360, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 63360, Int32)
                End Select
            Case "ft"
                Select Case ConvertedUnit.Abbreviation
                    Case "in"
                        ConvertedUnit.Value = OriginalUnit.Value * 12
                    Case "yd"
                        ' 10 ft gives 3 yd with 1 ft left.
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 3, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 3, Int32)
                    Case "rd"
                        ' A rod is 16.5 ft, so integer division can't be used; Int floors the
                        ' Double quotient. 40 ft gives 40 / 16.5 ≈ 2.42, floored to 2 rd. Int
                        ' rounds toward negative infinity, so -40 ft gives -3 rd, unlike \ in the
                        ' other branches.
                        ConvertedUnit.Value = CType(Int(CType(OriginalUnit.Value, Double) / 16.5), Decimal)
                        ' Mod with a Double divisor gives a Double, and CType then rounds it to a
                        ' whole number of feet: 40 Mod 16.5 = 7, so the answer reads "2 rd 7 ft".
                        ' Halves round to the even neighbour.
                        Remainder = CType(OriginalUnit.Value Mod 16.5, Int32)
                    Case "mi"
                        ' 6000 ft gives 1 mi with 720 ft left.
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 5280, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 5280, Int32)
                End Select
            Case "yd"
                Select Case ConvertedUnit.Abbreviation
                    Case "in"
                        ConvertedUnit.Value = OriginalUnit.Value * 36
                    Case "ft"
                        ConvertedUnit.Value = OriginalUnit.Value * 3
                    Case "rd"
                        ' A rod is 5.5 yd; 12 yd gives 12 / 5.5 ≈ 2.18, floored to 2 rd.
                        ConvertedUnit.Value = CType(Int(CType(OriginalUnit.Value, Double) / 5.5), Decimal)
                        ' 12 Mod 5.5 = 1, giving "2 rd 1 yd"; a leftover with a half, such as 3.5,
                        ' is rounded to a whole yard.
                        Remainder = CType(OriginalUnit.Value Mod 5.5, Int32)
                    Case "mi"
                        ' 4000 yd gives 2 mi with 480 yd left.
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 1760, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 1760, Int32)
                End Select
            Case "rd"
                Select Case ConvertedUnit.Abbreviation
                    Case "in"
                        ConvertedUnit.Value = OriginalUnit.Value * 198
                    Case "ft"
                        ' Goes through Double because 16.5 is a Double literal; 3 rd gives 49.5
                        ' ft, a fractional answer even in whole-number mode.
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Double) * 16.5, Decimal)
                    Case "yd"
                        ' 3 rd gives 16.5 yd by the same Double round trip.
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Double) * 5.5, Decimal)
                    Case "mi"
                        ' A mile is 320 rd; 700 rd gives 2 mi with 60 rd left.
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Int64) \ 320, Decimal)
                        Remainder = CType(OriginalUnit.Value Mod 320, Int32)
                End Select
            Case "mi"
                Select Case ConvertedUnit.Abbreviation
                    Case "in"
                        ' Multiplying by the largest factor; 0.25 mi gives 15840 in.
                        ConvertedUnit.Value = OriginalUnit.Value * 63360
                    Case "ft"
                        ConvertedUnit.Value = OriginalUnit.Value * 5280
                    Case "yd"
                        ConvertedUnit.Value = OriginalUnit.Value * 1760
                    Case "rd"
                        ' 1.5 mi gives 480 rd.
                        ConvertedUnit.Value = OriginalUnit.Value * 320
                    Case "mi"
                        ' NA
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Decimal versions of the weight factors: going up divides and going down multiplies, with no
    ''' leftover. CalculateSolution rounds the result to four places afterwards.
    ''' </summary>
    Private Sub GetWeightConversionWithDecimals()
        Select Case OriginalUnit.Abbreviation
            Case "oz"
                Select Case ConvertedUnit.Abbreviation
                    Case "lb"
                        ' Decimal division keeps the fraction: 37 oz gives 2.3125 lb.
                        ConvertedUnit.Value = OriginalUnit.Value / 16
                    Case "t"
                        ' 1000 oz gives 0.03125 t, which the rounding in CalculateSolution turns
                        ' into 0.0313.
                        ConvertedUnit.Value = OriginalUnit.Value / 32000
                End Select
            Case "lb"
                Select Case ConvertedUnit.Abbreviation
                    Case "oz"
                        ConvertedUnit.Value = OriginalUnit.Value * 16
                    Case "t"
                        ' 4500 lb gives 2.25 t.
                        ConvertedUnit.Value = OriginalUnit.Value / 2000
                End Select
            Case "t"
                Select Case ConvertedUnit.Abbreviation
                    Case "oz"
                        ' Same factor as the whole-number table, so both modes agree whenever the
                        ' input converts evenly.
                        ConvertedUnit.Value = OriginalUnit.Value * 32000
                    Case "lb"
                        ConvertedUnit.Value = OriginalUnit.Value * 2000
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Liquid factors in decimal form, the same ratios as the whole-number liquid table.
    ''' </summary>
    Private Sub GetLiquidVolumeConversionWithDecimals()
        Select Case OriginalUnit.Abbreviation
            Case "fl oz"
                Select Case ConvertedUnit.Abbreviation
                    Case "c"
                        ' 20 fl oz gives 2.5 c.
                        ConvertedUnit.Value = OriginalUnit.Value / 8
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value / 16
                    Case "qt"
                        ConvertedUnit.Value = OriginalUnit.Value / 32
                    Case "gal"
                        ' 300 fl oz gives 2.34375 gal, rounded to 2.3438 afterwards.
                        ConvertedUnit.Value = OriginalUnit.Value / 128
                End Select
            Case "c"
                Select Case ConvertedUnit.Abbreviation
                    Case "fl oz"
                        ConvertedUnit.Value = OriginalUnit.Value * 8
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value / 2
                    Case "qt"
                        ConvertedUnit.Value = OriginalUnit.Value / 4
                    Case "gal"
                        ' 35 c gives 2.1875 gal.
                        ConvertedUnit.Value = OriginalUnit.Value / 16
                End Select
            Case "pt"
                Select Case ConvertedUnit.Abbreviation
                    Case "fl oz"
                        ConvertedUnit.Value = OriginalUnit.Value * 16
                    Case "c"
                        ConvertedUnit.Value = OriginalUnit.Value * 2
                    Case "qt"
                        ConvertedUnit.Value = OriginalUnit.Value / 2
                    Case "gal"
                        ' 7 pt gives 0.875 gal.
                        ConvertedUnit.Value = OriginalUnit.Value / 8
                End Select
            Case "qt"
                Select Case ConvertedUnit.Abbreviation
                    Case "fl oz"
                        ConvertedUnit.Value = OriginalUnit.Value * 32
                    Case "c"
                        ConvertedUnit.Value = OriginalUnit.Value * 4
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value * 2
                    Case "gal"
                        ' 10 qt gives 2.5 gal.
                        ConvertedUnit.Value = OriginalUnit.Value / 4
                End Select
            Case "gal"
                Select Case ConvertedUnit.Abbreviation
                    Case "fl oz"
                        ConvertedUnit.Value = OriginalUnit.Value * 128
                    Case "c"
                        ConvertedUnit.Value = OriginalUnit.Value * 16
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value * 8
                    Case "qt"
                        ' Multiplication needs no rounding unless the input has more than four
                        ' decimal places.
                        ConvertedUnit.Value = OriginalUnit.Value * 4
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Cooking factors in decimal form, sized in drops as in the whole-number cooking table.
    ''' </summary>
    Private Sub GetCookingConversionWithDecimals()
        Select Case OriginalUnit.Abbreviation
            Case "drop"
                Select Case ConvertedUnit.Abbreviation
                    Case "pinch"
                        ' 20 drops gives 3.3333... pinch, which the rounding turns into 3.3333.
                        ConvertedUnit.Value = OriginalUnit.Value / 6
                    Case "ds"
                        ConvertedUnit.Value = OriginalUnit.Value / 12
                    Case "tsp"
                        ' 1 drop gives about 0.0104 tsp after rounding.
                        ConvertedUnit.Value = OriginalUnit.Value / 96
                    Case "tbsp"
                        ConvertedUnit.Value = OriginalUnit.Value / 288
                    Case "fl oz"
                        ConvertedUnit.Value = OriginalUnit.Value / 576
                    Case "gi"
                        ConvertedUnit.Value = OriginalUnit.Value / 2304
                    Case "c"
                        ConvertedUnit.Value = OriginalUnit.Value / 4608
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value / 9216
                    Case "qt"
                        ConvertedUnit.Value = OriginalUnit.Value / 18432
                    Case "gal"
                        ' Small inputs round to 0 here: fewer than about 3.7 drops (0.00005 gal)
                        ' show as 0 gal after the four-place rounding.
                        ConvertedUnit.Value = OriginalUnit.Value / 73728
                End Select
            Case "pinch"
                Select Case ConvertedUnit.Abbreviation
                    Case "drop"
                        ConvertedUnit.Value = OriginalUnit.Value * 6
                    Case "ds"
                        ' 5 pinch gives 2.5 ds.
                        ConvertedUnit.Value = OriginalUnit.Value / 2
                    Case "tsp"
                        ConvertedUnit.Value = OriginalUnit.Value / 16
                    Case "tbsp"
                        ConvertedUnit.Value = OriginalUnit.Value / 48
                    Case "fl oz"
                        ConvertedUnit.Value = OriginalUnit.Value / 96
                    Case "gi"
                        ConvertedUnit.Value = OriginalUnit.Value / 384
                    Case "c"
                        ConvertedUnit.Value = OriginalUnit.Value / 768
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value / 1536
                    Case "qt"
                        ConvertedUnit.Value = OriginalUnit.Value / 3072
                    Case "gal"
                        ' 1 pinch gives about 0.0000814 gal, which rounds to 0.0001.
                        ConvertedUnit.Value = OriginalUnit.Value / 12288
                End Select
            Case "ds"
                Select Case ConvertedUnit.Abbreviation
                    Case "drop"
                        ConvertedUnit.Value = OriginalUnit.Value * 12
                    Case "pinch"
                        ConvertedUnit.Value = OriginalUnit.Value * 2
                    Case "tsp"
                        ' 20 ds gives 2.5 tsp.
                        ConvertedUnit.Value = OriginalUnit.Value / 8
                    Case "tbsp"
                        ConvertedUnit.Value = OriginalUnit.Value / 24
                    Case "fl oz"
                        ConvertedUnit.Value = OriginalUnit.Value / 48
                    Case "gi"
                        ConvertedUnit.Value = OriginalUnit.Value / 192
                    Case "c"
                        ConvertedUnit.Value = OriginalUnit.Value / 384
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value / 768
                    Case "qt"
                        ConvertedUnit.Value = OriginalUnit.Value / 1536
                    Case "gal"
                        ' 6144 ds give exactly 1 gal.
                        ConvertedUnit.Value = OriginalUnit.Value / 6144
                End Select
            Case "tsp"
                Select Case ConvertedUnit.Abbreviation
                    Case "drop"
                        ConvertedUnit.Value = OriginalUnit.Value * 96
                    Case "pinch"
                        ConvertedUnit.Value = OriginalUnit.Value * 16
                    Case "ds"
                        ConvertedUnit.Value = OriginalUnit.Value * 8
                    Case "tbsp"
                        ' 10 tsp gives 3.3333 tbsp after rounding.
                        ConvertedUnit.Value = OriginalUnit.Value / 3
                    Case "fl oz"
                        ConvertedUnit.Value = OriginalUnit.Value / 6
                    Case "gi"
                        ConvertedUnit.Value = OriginalUnit.Value / 24
                    Case "c"
                        ConvertedUnit.Value = OriginalUnit.Value / 48
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value / 96
                    Case "qt"
                        ConvertedUnit.Value = OriginalUnit.Value / 192
                    Case "gal"
                        ' 768 tsp give exactly 1 gal.
                        ConvertedUnit.Value = OriginalUnit.Value / 768
                End Select
            Case "tbsp"
                Select Case ConvertedUnit.Abbreviation
                    Case "drop"
                        ConvertedUnit.Value = OriginalUnit.Value * 288
                    Case "pinch"
                        ConvertedUnit.Value = OriginalUnit.Value * 48
                    Case "ds"
                        ConvertedUnit.Value = OriginalUnit.Value * 24
                    Case "tsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 3
                    Case "fl oz"
                        ' 5 tbsp gives 2.5 fl oz.
                        ConvertedUnit.Value = OriginalUnit.Value / 2
                    Case "gi"
                        ConvertedUnit.Value = OriginalUnit.Value / 4
                    Case "c"
                        ConvertedUnit.Value = OriginalUnit.Value / 8
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value / 16
                    Case "qt"
                        ConvertedUnit.Value = OriginalUnit.Value / 32
                    Case "gal"
                        ' 64 tbsp give 0.5 gal.
                        ConvertedUnit.Value = OriginalUnit.Value / 128
                End Select
            Case "fl oz"
                Select Case ConvertedUnit.Abbreviation
                    Case "drop"
                        ConvertedUnit.Value = OriginalUnit.Value * 576
                    Case "pinch"
                        ConvertedUnit.Value = OriginalUnit.Value * 96
                    Case "ds"
                        ConvertedUnit.Value = OriginalUnit.Value * 48
                    Case "tsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 6
                    Case "tbsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 2
                    Case "gi"
                        ' 10 fl oz gives 2.5 gi.
                        ConvertedUnit.Value = OriginalUnit.Value / 4
                    Case "c"
                        ConvertedUnit.Value = OriginalUnit.Value / 8
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value / 16
                    Case "qt"
                        ConvertedUnit.Value = OriginalUnit.Value / 32
                    Case "gal"
                        ' Same factor as the fl oz to gal branch of the liquid decimal table.
                        ConvertedUnit.Value = OriginalUnit.Value / 128
                End Select
            Case "gi"
                Select Case ConvertedUnit.Abbreviation
                    Case "drop"
                        ConvertedUnit.Value = OriginalUnit.Value * 2304
                    Case "pinch"
                        ConvertedUnit.Value = OriginalUnit.Value * 384
                    Case "ds"
                        ConvertedUnit.Value = OriginalUnit.Value * 192
                    Case "tsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 24
                    Case "tbsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 8
                    Case "fl oz"
                        ConvertedUnit.Value = OriginalUnit.Value * 4
                    Case "c"
                        ' 5 gi gives 2.5 c.
                        ConvertedUnit.Value = OriginalUnit.Value / 2
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value / 4
                    Case "qt"
                        ConvertedUnit.Value = OriginalUnit.Value / 8
                    Case "gal"
                        ' 32 gi make a gallon; 8 gi gives 0.25 gal.
                        ConvertedUnit.Value = OriginalUnit.Value / 32
                End Select
            Case "c"
                Select Case ConvertedUnit.Abbreviation
                    Case "drop"
                        ConvertedUnit.Value = OriginalUnit.Value * 4608
                    Case "pinch"
                        ConvertedUnit.Value = OriginalUnit.Value * 768
                    Case "ds"
                        ConvertedUnit.Value = OriginalUnit.Value * 384
                    Case "tsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 48
                    Case "tbsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 16
                    Case "fl oz"
                        ConvertedUnit.Value = OriginalUnit.Value * 8
                    Case "gi"
                        ConvertedUnit.Value = OriginalUnit.Value * 2
                    Case "pt"
                        ' 3 c gives 1.5 pt.
                        ConvertedUnit.Value = OriginalUnit.Value / 2
                    Case "qt"
                        ConvertedUnit.Value = OriginalUnit.Value / 4
                    Case "gal"
                        ' 35 c gives 2.1875 gal, matching the liquid decimal table.
                        ConvertedUnit.Value = OriginalUnit.Value / 16
                End Select
            Case "pt"
                Select Case ConvertedUnit.Abbreviation
                    Case "drop"
                        ConvertedUnit.Value = OriginalUnit.Value * 9216
                    Case "pinch"
                        ConvertedUnit.Value = OriginalUnit.Value * 1536
                    Case "ds"
                        ConvertedUnit.Value = OriginalUnit.Value * 768
                    Case "tsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 96
                    Case "tbsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 32
                    Case "fl oz"
                        ConvertedUnit.Value = OriginalUnit.Value * 16
                    Case "gi"
                        ConvertedUnit.Value = OriginalUnit.Value * 4
                    Case "c"
                        ConvertedUnit.Value = OriginalUnit.Value * 2
                    Case "qt"
                        ' 7 pt gives 3.5 qt.
                        ConvertedUnit.Value = OriginalUnit.Value / 2
                    Case "gal"
                        ' 7 pt gives 0.875 gal.
                        ConvertedUnit.Value = OriginalUnit.Value / 8
                End Select
            Case "qt"
                Select Case ConvertedUnit.Abbreviation
                    Case "drop"
                        ConvertedUnit.Value = OriginalUnit.Value * 18432
                    Case "pinch"
                        ConvertedUnit.Value = OriginalUnit.Value * 3072
                    Case "ds"
                        ConvertedUnit.Value = OriginalUnit.Value * 1536
                    Case "tsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 192
                    Case "tbsp"
                        ' 1.5 qt gives 96 tbsp.
                        ConvertedUnit.Value = OriginalUnit.Value * 64
                    Case "fl oz"
                        ConvertedUnit.Value = OriginalUnit.Value * 32
                    Case "gi"
                        ConvertedUnit.Value = OriginalUnit.Value * 8
                    Case "c"
                        ConvertedUnit.Value = OriginalUnit.Value * 4
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value * 2
                    Case "gal"
                        ' 9 qt gives 2.25 gal.
                        ConvertedUnit.Value = OriginalUnit.Value / 4
                End Select
            Case "gal"
                Select Case ConvertedUnit.Abbreviation
                    Case "drop"
                        ConvertedUnit.Value = OriginalUnit.Value * 73728
                    Case "pinch"
                        ConvertedUnit.Value = OriginalUnit.Value * 12288
                    Case "ds"
                        ConvertedUnit.Value = OriginalUnit.Value * 6144
                    Case "tsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 768
                    Case "tbsp"
                        ' 0.5 gal gives 128 tbsp.
                        ConvertedUnit.Value = OriginalUnit.Value * 256
                    Case "fl oz"
                        ConvertedUnit.Value = OriginalUnit.Value * 128
                    Case "gi"
                        ConvertedUnit.Value = OriginalUnit.Value * 32
                    Case "c"
                        ConvertedUnit.Value = OriginalUnit.Value * 16
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value * 8
                    Case "qt"
                        ' The last case; pairs not listed leave ConvertedUnit.Value unchanged.
                        ConvertedUnit.Value = OriginalUnit.Value * 4
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Dry factors in decimal form, measured in pints as in the whole-number dry table.
    ''' </summary>
    Private Sub GetDryVolumeConversionWithDecimals()
        Select Case OriginalUnit.Abbreviation
            Case "pt"
                Select Case ConvertedUnit.Abbreviation
                    Case "qt"
                        ' 5 pt gives 2.5 qt.
                        ConvertedUnit.Value = OriginalUnit.Value / 2
                    Case "pk"
                        ConvertedUnit.Value = OriginalUnit.Value / 16
                    Case "bu"
                        ' 100 pt gives 1.5625 bu.
                        ConvertedUnit.Value = OriginalUnit.Value / 64
                End Select
            Case "qt"
                Select Case ConvertedUnit.Abbreviation
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value * 2
                    Case "pk"
                        ' 20 qt gives 2.5 pk.
                        ConvertedUnit.Value = OriginalUnit.Value / 8
                    Case "bu"
                        ConvertedUnit.Value = OriginalUnit.Value / 32
                End Select
            Case "pk"
                Select Case ConvertedUnit.Abbreviation
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value * 16
                    Case "qt"
                        ConvertedUnit.Value = OriginalUnit.Value * 8
                    Case "bu"
                        ' 10 pk gives 2.5 bu.
                        ConvertedUnit.Value = OriginalUnit.Value / 4
                End Select
            Case "bu"
                Select Case ConvertedUnit.Abbreviation
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value * 64
                    Case "qt"
                        ConvertedUnit.Value = OriginalUnit.Value * 32
                    Case "pk"
                        ' 1.5 bu gives 6 pk.
                        ConvertedUnit.Value = OriginalUnit.Value * 4

                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Linear factors in decimal form; the rod pairs still go through Double because their factors
    ''' are the Double literals 16.5 and 5.5.
    ''' </summary>
    Private Sub GetLinearConversionWithDecimals()
        Select Case OriginalUnit.Abbreviation
            Case "in"
                Select Case ConvertedUnit.Abbreviation
                    Case "ft"
                        ' 40 in gives 3.3333 ft after rounding.
                        ConvertedUnit.Value = OriginalUnit.Value / 12
                    Case "yd"
                        ConvertedUnit.Value = OriginalUnit.Value / 36
                    Case "rd"
                        ' 400 in gives about 2.0202 rd after rounding.
                        ConvertedUnit.Value = OriginalUnit.Value / 198
                    Case "mi"
                        ' 70000 in gives about 1.1048 mi after rounding.
                        ConvertedUnit.Value = OriginalUnit.Value / 63360
                End Select
            Case "ft"
                Select Case ConvertedUnit.Abbreviation
                    Case "in"
                        ConvertedUnit.Value = OriginalUnit.Value * 12
                    Case "yd"
                        ConvertedUnit.Value = OriginalUnit.Value / 3
                    Case "rd"
                        ' 40 ft gives 40 / 16.5 ≈ 2.424242 as a Double, which is converted back to
                        ' Decimal and then rounded to 2.4242.
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Double) / 16.5, Decimal)
                    Case "mi"
                        ' 6000 ft gives about 1.1364 mi after rounding.
                        ConvertedUnit.Value = OriginalUnit.Value / 5280
                End Select
            Case "yd"
                Select Case ConvertedUnit.Abbreviation
                    Case "in"
                        ConvertedUnit.Value = OriginalUnit.Value * 36
                    Case "ft"
                        ConvertedUnit.Value = OriginalUnit.Value * 3
                    Case "rd"
                        ' 12 yd gives 2.181818..., rounded to 2.1818.
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Double) / 5.5, Decimal)
                    Case "mi"
                        ' 4000 yd gives about 2.2727 mi after rounding.
                        ConvertedUnit.Value = OriginalUnit.Value / 1760
                End Select
            Case "rd"
                Select Case ConvertedUnit.Abbreviation
                    Case "in"
                        ConvertedUnit.Value = OriginalUnit.Value * 198
                    Case "ft"
                        ' 3 rd gives 49.5 ft; 16.5 is exact in Double, so whole rod counts convert
                        ' without error.
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Double) * 16.5, Decimal)
                    Case "yd"
                        ConvertedUnit.Value = CType(CType(OriginalUnit.Value, Double) * 5.5, Decimal)
                    Case "mi"
                        ' 700 rd gives 2.1875 mi.
                        ConvertedUnit.Value = OriginalUnit.Value / 320
                End Select
            Case "mi"
                Select Case ConvertedUnit.Abbreviation
                    Case "in"
                        ConvertedUnit.Value = OriginalUnit.Value * 63360
                    Case "ft"
                        ConvertedUnit.Value = OriginalUnit.Value * 5280
                    Case "yd"
                        ConvertedUnit.Value = OriginalUnit.Value * 1760
                    Case "rd"
                        ' Same factor as the whole-number table.
                        ConvertedUnit.Value = OriginalUnit.Value * 320
                End Select
        End Select
    End Sub

#End Region

#End Region
#Region "Serialization Code"

    ''' <summary>
    ''' Writes the value set as xml.
    ''' </summary>
    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        ' A missing writer writes nothing and hands back Nothing, so a caller that chains the
        ' returned writer has to handle that.
        If writer Is Nothing Then Return Nothing

        ' Opens the wrapper element; both units are written inside it, original first, which is
        ' the order ReadXml expects. RemainderOptions and the formatted strings are not written
        ' here.
        writer.WriteStartElement("valueSet")

        'Write OriginalUnit
        writer = OriginalUnit.WriteXml(writer)

        'Write ConvertedUnit
        writer = ConvertedUnit.WriteXml(writer)

        ' Closes valueSet; each unit's WriteXml has to leave its own elements closed for this call
        ' to close the wrapper.
        writer.WriteEndElement()

        ' Returns the writer that the last unit's WriteXml handed back, so callers can keep
        ' writing after the valueSet element.
        Return writer
    End Function


    ''' <summary>
    ''' Reads the xml
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)


        ' With no iterator the method returns at once and both units keep their current values.
        If iterator Is Nothing Then Return

        ' Moves to the first node, which must be the original unit's data, matching the order
        ' WriteXml writes. The Boolean MoveNext returns is not checked, so a short node set is not
        ' detected here.
        iterator.MoveNext()


        ' The original unit is read in place; after ReadXml, RemainderOptions and the formatted
        ' strings are unchanged, so CalculateSolution has to run again to rebuild the texts.
        OriginalUnit.ReadXml(iterator)
        ' Moves on to the second node, which must hold the converted unit.
        iterator.MoveNext()


        ' The converted unit's stored Value comes back as written; it is not recalculated from the
        ' original.
        ConvertedUnit.ReadXml(iterator)

    End Sub

#End Region

    ''' <summary>
    ''' Returns Object as ICloneable requires, so callers cast the result back to USMeasureValueSet.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone

        ' The copy gets its own OriginalUnit and ConvertedUnit, so editing or running
        ' CalculateSolution on either one leaves the other's values unchanged. The formatted
        ' strings, RemainderOptions and Remainder are copied as values.
        Dim clonedSet As USMeasureValueSet = CType(MemberwiseClone(), USMeasureValueSet)
        ' CType throws InvalidCastException if MeasuresUnit.Clone returns something other than a
        ' MeasuresUnit.
        clonedSet.OriginalUnit = CType(OriginalUnit.Clone, MeasuresUnit)
        clonedSet.ConvertedUnit = CType(ConvertedUnit.Clone, MeasuresUnit)
        ' The copy keeps the current Remainder, so CalculateSolution on the copy resets it before
        ' use, as on the original.
        Return clonedSet
    End Function
End Class
