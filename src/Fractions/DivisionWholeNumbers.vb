' Generates, displays and saves a worksheet of division exercises that each pair a whole number
' with a proper fraction. GenerateNewData fills ValueSets from the task, denominator and range
' settings, retrying to avoid repeated pairs. UpdateValueSets computes each solution,
' CreateExercises wraps each value set in an exercise at the same index, and CreateStructure and
' RefreshStructure build and lay out those exercises. ValueSets and Items are kept in matching
' order, so Shuffle reorders both with one permutation. The value sets travel through XML in
' WriteElement and ReadElement, while the options methods save only the settings.
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.Math.Utilities
Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.Properties
Imports ZallaLor.MathResourceStudio.Properties.TypeConverters
Imports ZallaLor.MathResourceStudio.Properties.Editors
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Design
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid

Namespace Fractions
Public Class DivisionWholeNumbers
   Inherits DocData.ExerciseSet

   ''' <summary>
   ''' Generated or loaded value sets, one per exercise, in the same order as Items.
   ''' </summary>
   Private _valueSets As New TCollection(Of DivisionWholeNumbersValueSet)
#Region " Public Properties "
   Public ReadOnly Property ValueSets() As TCollection(Of DivisionWholeNumbersValueSet)
      Get
         Return _valueSets
      End Get
   End Property

   Private _task As TaskEnumeration = TaskEnumeration.WholeNumbersByFractions
   <Browsable(True)> _
   <PropertyValueDisplayedAs("Whole Numbers by Fractions", "Fractions by Whole Numbers", "Mixed")> _
   Public Property Task() As TaskEnumeration
      Get
         Return Me._task
      End Get
      Set(ByVal value As TaskEnumeration)
         Me._task = value
      End Set
   End Property

   ''' <summary>
   ''' Pipe-separated candidate denominators that GenerateNewData passes to GetRandomIntegerArray.
   ''' </summary>
   Private _denominators As String = "3|4|5|6|8"
   <Browsable(True)> _
   <TypeConverter(GetType(ConverterGeneric))> _
   <Editor(GetType(EditorDenominators), GetType(UITypeEditor))> _
   Public Property Denominators() As String
      Get
         Return Me._denominators
      End Get
      Set(ByVal value As String)
         Me._denominators = value
      End Set
   End Property

   Private _rangeHigh As Integer = 9
   <Browsable(True)> _
   <PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), 1, 99999)> _
   Public Property RangeHigh() As Integer
      Get
         Return _rangeHigh
      End Get
      Set(ByVal value As Integer)
         _rangeHigh = value
      End Set
   End Property

   Private _rangeLow As Integer = 1
   <Browsable(True)> _
   <PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), 1, 99999)> _
   Public Property RangeLow() As Integer
      Get
         Return _rangeLow
      End Get
      Set(ByVal value As Integer)
         _rangeLow = value
      End Set
   End Property

#End Region

#Region " GetProperties "
   Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
      If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
      Dim segment As PropertyEnumerator = GetInitialProperties(propGrid)
      Dim iset As PropertyEnumerator

      'ANSWER LINE
      iset = propGrid.AppendProperty(segment, PropertyIdEnumeration.CheckBox, "Answer Lines", Me, "AnswerLine", "")
      iset.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
      iset.Property.Value.Look = New PropertyCheckboxLook
      ' Unlike the other properties here, this one is tagged DocumentRefresh rather than
      ' ExerciseSetGenerate.
      iset.Property.Tag = PropertyTagEnumeration.DocumentRefresh
      iset.Property.Comment = "Determines whether an answer line is provided for each exercise."

      'TASK
      iset = propGrid.AppendProperty(segment, PropertyIdEnumeration.RadioButton, "Task", Me, "Task", "")
      iset.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
      iset.Property.Value.Look = New PropertyRadioButtonLook
      ' One row per displayed choice (three names in the Task attribute), so each radio button
      ' gets its own line.
      iset.Property.HeightMultiplier = iset.Property.Value.GetDisplayedValues().Length
      iset.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
      iset.Property.Comment = "Sets the task for this activity."

      'DENOMINATORS
      iset = propGrid.AppendProperty(segment, PropertyIdEnumeration.General, "Denominators", Me, "Denominators", "")
      iset.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
      iset.Property.Comment = "Sets the possible denominator values."

      'WHOLE NUMBER RANGE
      Dim rangeDisplayText As String = 1.ToString("N0", CultureInfo.CurrentCulture) & " to " & 99999.ToString("N0", CultureInfo.CurrentCulture)
      'high
      iset = propGrid.AppendProperty(segment, PropertyIdEnumeration.General, "Whole Number High", Me, "RangeHigh", "")
      iset.Property.Comment = String.Concat("Sets the high end of the value range. Valid values: ", rangeDisplayText)
      iset.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
      'low
      iset = propGrid.AppendProperty(segment, PropertyIdEnumeration.General, "Whole Number Low", Me, "RangeLow", "")
      iset.Property.Comment = String.Concat("Sets the low end of the value range. Valid values: ", rangeDisplayText)
      iset.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

      GetFinalProperties(propGrid)
   End Sub
#End Region

   Public Sub New()
      ' WriteElement uses ElementName as the name of the root element it writes.
      Me.ElementName = "Fractions.DivisionWholeNumbers"
      Me.Name = "Division with Whole Numbers"
      Me.Instructions.Text = "Divide."
      Me.HasAnswerBank = True
   End Sub

#Region "Property Routing"
   ''' <summary>
   ''' Order matters: solutions need value sets, exercises wrap the value sets by index, and
   ''' structure needs exercises.
   ''' </summary>
   Public Overrides Sub ExerciseSetGenerate()
      GenerateNewData()
      UpdateValueSets()
      CreateExercises()
      CreateStructure()
      MyBase.ExerciseSetGenerate()
   End Sub

   Public Overrides Sub ExerciseSetUpdate()
      UpdateValueSets()
      MyBase.ExerciseSetUpdate()
   End Sub
#End Region

   ''' <summary>
   ''' Rebuilds exercises from the value sets that ReadElement loaded, then formats them before the
   ''' base setup runs.
   ''' </summary>
   Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
      CreateExercises()
      CreateStructure()
      RefreshStructure()
      MyBase.SetupAfterOpen(width)
   End Sub

   Public Overrides Sub Refresh()
      MyBase.Refresh()
      Me.RefreshStructure()
   End Sub

   Public Overrides Sub GenerateNewData()

      'Magic number for Denominators array size = 200

      Dim randomGen As New Random(CInt(DateTime.Now.Ticks Mod Integer.MaxValue))
      Dim ValArray() As Integer = GetRandomIntegerArray(Me.Denominators, 200)
      Dim lowLimit, highLimit As Integer
      Dim taskIndex, rndDen As Integer
      highLimit = Me.RangeHigh
      ' RangeLow is passed through CheckMinValue together with RangeHigh, so the lower bound used
      ' comes from that helper.
      lowLimit = Math.Utilities.CheckMinValue(Me.RangeLow, highLimit)

      ' Every call starts from an empty collection and a zero duplicate count.
      Me.ValueSets.Clear()
      Me.DuplicateCount = 0

      ' Each exercise gets exactly one value set: either a non-duplicate, or the last attempt once
      ' 1000 retries are used up.
      For index As Integer = 0 To Me.NumberOfExercises - 1
         Dim duplicate As Boolean

         Dim count As Integer = 0
         Do

            'task
            Select Case Task
               Case TaskEnumeration.WholeNumbersByFractions : taskIndex = TaskEnumeration.WholeNumbersByFractions
               Case TaskEnumeration.FractionsByWholeNumbers : taskIndex = TaskEnumeration.FractionsByWholeNumbers
               ' Mixed picks 0 or 1 at random; any value other than WholeNumbersByFractions is
               ' handled as the fraction-first order below.
               Case TaskEnumeration.Mixed : taskIndex = randomGen.Next(2)
            End Select

            Dim denNum As Integer = 0
            Dim numNum As Integer = 0
            Dim wholeNum As Integer = randomGen.Next(lowLimit, highLimit + 1)
            ' The whole-number operand is a fraction with zero numerator and denominator, so only
            ' its whole part is set.
            Dim f1 As New Fraction(numNum, denNum, wholeNum)

            'random denominator
            rndDen = ValArray(GetRandomCounter200)

            'random numerator
            numNum = randomGen.Next(1, rndDen)
            Dim wholeNum2 As Integer = 0
            Dim f2 As New Fraction(numNum, rndDen, wholeNum2)

            'duplicate checking
            For ic As Integer = 0 To index - 1
               ' A pair counts as a duplicate only when it matches an earlier set in the same
               ' order, so 3 ÷ 1/4 and 1/4 ÷ 3 are both allowed.
               If (taskIndex = TaskEnumeration.WholeNumbersByFractions AndAlso f1 = Me.ValueSets(ic).Fraction1 AndAlso f2 = Me.ValueSets(ic).Fraction2) OrElse _
                  (taskIndex <> TaskEnumeration.WholeNumbersByFractions AndAlso f2 = Me.ValueSets(ic).Fraction1 AndAlso f1 = Me.ValueSets(ic).Fraction2) Then
                  duplicate = True
                  Exit For
               Else
                  duplicate = False
               End If
            Next

            'if duplicate exists drop out and generate again if count <= to 1000 otherwise keep what we have and move on
            If Not duplicate Then
               Dim vs As New DivisionWholeNumbersValueSet
               If taskIndex = TaskEnumeration.WholeNumbersByFractions Then
                  vs.Fraction1 = f1
                  vs.Fraction2 = f2
               Else
                  vs.Fraction1 = f2
                  vs.Fraction2 = f1
               End If
               vs.Task = taskIndex
               Me.ValueSets.Add(vs)
               Exit Do
            Else
               ' At count 1000 the repeated pair is stored anyway and counted; count then becomes
               ' 1001, which ends the loop after 1001 attempts.
               If count = 1000 Then
                  Dim valueSet As New DivisionWholeNumbersValueSet
                  If taskIndex = TaskEnumeration.WholeNumbersByFractions Then
                     valueSet.Fraction1 = f1
                     valueSet.Fraction2 = f2
                  Else
                     valueSet.Fraction1 = f2
                     valueSet.Fraction2 = f1
                  End If
                  valueSet.Task = taskIndex
                  Me.ValueSets.Add(valueSet)

                  DuplicateCount += 1
               End If
            End If

            count += 1
         Loop While count <= 1000
      Next
      ' Any pair kept after exhausting retries switches on ShowDuplicates.
      If Me.DuplicateCount > 0 Then
         Me.ShowDuplicates = True
      End If
   End Sub

   ''' <summary>
   ''' Must run after ValueSets changes so each set holds a current solution before exercises are
   ''' built or saved.
   ''' </summary>
   Private Sub UpdateValueSets()

      For Each vs As DivisionWholeNumbersValueSet In Me.ValueSets
         vs.CalculateSolution()
      Next

   End Sub

   Public Sub CreateExercises()
      Me.Items.Clear()
      For index As Integer = 0 To Me.ValueSets.Count - 1
         ' ExerciseIndex records the value set position; EditItem uses it to update the answer
         ' bank entry.
         Dim ex As New DivisionWholeNumbersExercise(Me.ValueSets(index))
         ex.ExerciseIndex = index
         Me.Items.Add(ex)
      Next
   End Sub

   Private Sub CreateStructure()
      For Each ex As Exercise In Me.Items
         ex.CreateStructure()
      Next
   End Sub

   Private Sub RefreshStructure()
      ' The fraction font is 70% of the base size, for example 12 pt gives 8.4 pt.
      Dim baseFont As Font = Me.Appearance.MyFont
      Dim FractionFont As New Font(baseFont.FontFamily, CSng(baseFont.Size * 0.7), baseFont.Style)
      ' Each item is cast to DivisionWholeNumbersExercise, so any other item type here raises
      ' InvalidCastException.
      For Each dwne As DivisionWholeNumbersExercise In Me.Items
         dwne.RefreshStructureFormat(baseFont, FractionFont, Me.Appearance.MyColor, Me.Appearance.MyKeyColor)
         dwne.RefreshExerciseNumber(Me.Numbering.MyFont, Me.Numbering.MyColor)
      Next

      ' Answer lines are set after formatting and before CalculateDimensions, so dimensions
      ' include the shared answer-line width.
      SetAnswerLines()

      For Each dwne As DivisionWholeNumbersExercise In Me.Items
         dwne.CalculateDimensions()
      Next
      FractionFont.Dispose()
   End Sub

   ''' <summary>
   ''' Gives every exercise the widest answer label width, for example widths 30, 45 and 38 all
   ''' become 45; with no items nothing is set.
   ''' </summary>
   Private Sub SetAnswerLines()
      Dim temp, maxWidth As Integer
      Dim shwAnswerLine As Boolean = Me.AnswerLine

      For Each ex As Exercise In Me.Items
         temp = ex.AcquireAnswerLabelWidth
         If temp > maxWidth Then maxWidth = temp
      Next
      'set widths and visibility
      For Each ex As Exercise In Me.Items
         ex.AnswerLineWidth = maxWidth
         ex.SetAnswerLineVisibility(shwAnswerLine)
      Next
   End Sub

   ''' <summary>
   ''' One scrambled index list is applied to both ValueSets and Items, so each value set stays
   ''' paired with its exercise.
   ''' </summary>
   Public Overrides Sub Shuffle()

      Dim newValueSet As New TCollection(Of DivisionWholeNumbersValueSet)
      Dim newSet As New ItemCollection
      Dim newDisplayOrder As TCollection(Of Int32) = Math.Utilities.GetScrambledIntegers(Me.ValueSets.Count)
      'copy values by new order
      For index As Integer = 0 To Me.ValueSets.Count - 1
         newValueSet.Add(CType(Me.ValueSets(newDisplayOrder(index)).Clone, DivisionWholeNumbersValueSet))
         newSet.Add(CType(Me.Items(newDisplayOrder(index)).Clone, Exercise))
      Next
      ' The originals are cleared only after the reordered copies are complete, and clones of
      ' those copies are added back.
      Me.ValueSets.Clear()
      Me.Items.Clear()
      For Each nv As DivisionWholeNumbersValueSet In newValueSet
         Me.ValueSets.Add(CType(nv.Clone, DivisionWholeNumbersValueSet))
      Next
      For Each ex As Exercise In newSet
         Me.Items.Add(CType(ex.Clone, Exercise))
      Next
   End Sub

   ''' <summary>
   ''' Writes the settings, then the base content, then a ValueSets element holding each value set
   ''' in collection order; ReadElement reads them back in this layout.
   ''' </summary>
   Public Overrides Function WriteElement(writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
      If writer Is Nothing Then Throw New ArgumentNullException("writer")
      writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")
      writer = XmlUtilities.WriteProperties(writer, CType(Me, Object), "General")
      writer = MyBase.WriteElement(writer)

      writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
      For Each vs As DivisionWholeNumbersValueSet In Me.ValueSets
         writer = vs.WriteXml(writer)
      Next
      writer.WriteEndElement()

      writer.WriteEndElement()
      Return writer
   End Function

   ''' <summary>
   ''' Writes only the settings and base options, without value sets.
   ''' </summary>
   Public Overrides Function WriteOptions(writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
      If writer Is Nothing Then Throw New ArgumentNullException("writer")
      writer.WriteStartElement("Options", "http://www.zallalor.com")
      writer = XmlUtilities.WriteProperties(writer, CType(Me, Object), "General")
      writer = MyBase.WriteOptions(writer)
      writer.WriteEndElement()
      Return writer
   End Function

   ''' <summary>
   ''' A Nothing iterator is ignored; loaded value sets are appended to whatever ValueSets already
   ''' holds.
   ''' </summary>
   Public Overrides Sub ReadElement(iterator As System.Xml.XPath.XPathNodeIterator)
      If iterator Is Nothing Then Exit Sub
      XmlUtilities.ReadProperties(iterator, CType(Me, Object), "General")
      MyBase.ReadElement(iterator)

      Dim iterator2 As XPathNodeIterator

      ' Only the first ValueSets descendant is used, and each of its child elements becomes one
      ' value set.
      Dim set1 As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
      set1.MoveNext()
      set1 = set1.Current.SelectChildren(XPathNodeType.Element)

      If set1.Count > 0 Then
         Do While set1.MoveNext
            Dim vs As New DivisionWholeNumbersValueSet
            iterator2 = set1.Current.SelectChildren(XPathNodeType.Element)
            vs.ReadXml(iterator2)
            Me.ValueSets.Add(vs)
         Loop
      End If
   End Sub

   Public Overrides Sub ReadOptions(iterator As System.Xml.XPath.XPathNodeIterator)
      If iterator Is Nothing Then Exit Sub
      XmlUtilities.ReadProperties(iterator, CType(Me, Object), "General")
      MyBase.ReadOptions(iterator)
   End Sub

#Region " Editing Exercises "
   ''' <summary>
   ''' Returns True only when an exercise was edited and accepted; in every other case the function
   ''' ends without a return value and yields False.
   ''' </summary>
   Public Overrides Function EditItem(item As Items.Item) As Boolean
      If item Is Nothing Then Exit Function
      If item.ItemType = ItemTypeEnumeration.Exercise Then
         Dim ex As DivisionWholeNumbersExercise = CType(item, DivisionWholeNumbersExercise)
         If ex.Edit() Then
            ' Replaces the answer bank entry at the exercise index with the new formatted
            ' solution.
            Me.AnswerBank.ChangeAnswerBank(ex.ExerciseIndex, ex.AcquireFormattedSolution)
            Return True
         End If
      End If
   End Function
#End Region

#Region " Clone "
   Public Overloads Overrides Function Clone() As Object
      ' MemberwiseClone shares references, so the value set collection is cloned separately to
      ' keep the copy independent.
      Dim dwn As DivisionWholeNumbers = CType(MemberwiseClone(), DivisionWholeNumbers)
      dwn._valueSets = CType(Me.ValueSets.Clone(), TCollection(Of DivisionWholeNumbersValueSet))
      ' The shallow copy is then passed to the Clone overload that takes an object, whose result
      ' is returned.
      dwn = CType(Clone(dwn), DivisionWholeNumbers)
      Return dwn
   End Function
#End Region

End Class
End Namespace
