' Turns a bitmap into a processed image through CalcIpi, a fixed sequence of steps: rotate,
' convert to a 24 bpp byte array, sharpen, repeat rows, blur two copies, build a difference image,
' optionally invert dark background areas, expand colours, raise contrast, reduce noise, then
' rebuild the bitmap, rotate back and crop to the original size. Most steps call
' PixelManipulationCalc with an Integer option array whose first element picks the operation from
' CalcIndexEnum and whose later elements are scaled parameters; on return its first two elements
' hold the lowest and highest channel values computed. Blur builds smoothing out of several
' one-directional BlurInternal passes, reversing the whole array between them. Progress goes out
' through the Progress event raised from the MainIndex, MinorIndex and ProgressWort setters,
' throttled by one shared timestamp, and the CancelOperation flag is polled inside the pixel
' loops. DoCopyIsActive makes CalcIpi refuse a second call while one is running.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

Imports Dsp_ImageManipulation.TB.Imaging

''' <summary>
''' The fields below are shared by all methods, so the progress indices, the cancel flag and the
''' noise-reduction dictionary belong to whichever operation is currently running on this instance.
''' </summary>
Class clsCalc
    ''' <summary>
    ''' enthält die errechneten Anzahlen der gleichen Farbwerte
    ''' </summary>
    ''' <remarks></remarks>
    Private NoiseReductionDictionary As New Generic.Dictionary(Of Byte, Integer)
    ''' <summary>
    ''' True while CalcIpi runs; a second CalcIpi call during that time returns Nothing at once, and
    ''' IsBusy reports this flag.
    ''' </summary>
    Private DoCopyIsActive As Boolean
    ''' <summary>
    ''' Operation codes placed in Value(0) of the option array for PixelManipulationCalc; Blur hands
    ''' the work to the Blur method, IpiRows to IpiZeilen, and the other codes run per pixel in the
    ''' main loop.
    ''' </summary>
    Public Enum CalcIndexEnum As Integer
        None = 0
        ChangeColor = 1
        Sharp = 2
        BlurInternal = 3
        Gray = 4
        IpiRows = 5
        [Contrast] = 6
        [Brightness] = 7
        [Blur] = 83
        DifferenceGray = 100
        IpiDifference = 101
        Multiply = 102
        Add = 103
        Substract = 104
        Maximum = 105
        Minimum = 109
        ReplaceColor = 106
        ExpandColor = 107
        NoiseReduction = 108
        Sharp2 = 992
    End Enum
    ''' <summary>
    ''' Chooses which CalcIpi steps run: Quickest skips both blur steps, colour expansion, contrast
    ''' and noise reduction, restricts sharpening and the difference step to a circle and rotates
    ''' with low interpolation; BetterQuick adds the blurs and contrast; GoodQuality also expands
    ''' colours; BestQuality also reduces noise.
    ''' </summary>
    Enum SpeedModeEnum
        GoodQuality = 0
        BestQuality = 1
        Quickest = 2
        BetterQuick = 3
    End Enum
    ''' <summary>
    ''' m_MainIndex is the percentage of CalcIpi steps done, m_MinorIndex the percentage of rows
    ''' done in the current pixel pass; both stay within 0..100 when set through their properties.
    ''' </summary>
    Private m_MainIndex As Integer
    Private m_MinorIndex As Integer
#Region "Progress-Eigenschaften"
    Private m_ProgressWort As String
    ''' <summary>
    ''' Time of the last Progress event; the three progress setters share it, so together they raise
    ''' at most one event per 150 ms, except where ProgressWort forces one through.
    ''' </summary>
    Private OldRaiseEventTime As Date
#Region "Minor/MainIndex"
    ''' <summary>
    ''' Clamped to 0..100. A change resets MinorIndex to 0 so a new step starts its row progress
    ''' from zero; for example actionIndex 3 of 13 steps gives (3 / 13) * 100 = 23.08, stored as 23.
    ''' </summary>
    Private Property MainIndex() As Integer
        Get
            Return m_MainIndex
        End Get
        Set(ByVal value As Integer)
            If value < 0 Then value = 0
            If value > 100 Then value = 100
            If m_MainIndex <> value Then
                MinorIndex = 0
                If Now.Subtract(OldRaiseEventTime).TotalMilliseconds > 150 Then
                    RaiseEvent Progress(ProgressWort, value, MinorIndex)
                    OldRaiseEventTime = Now
                End If
            End If
            ' The field is stored even when the event was throttled, so the next event that does
            ' get through carries the latest value.
            m_MainIndex = value
        End Set
    End Property
    ''' <summary>
    ''' Row progress inside one pixel pass; PixelManipulationCalc sets it to y / Height * 100 for
    ''' every row, and the setter clamps it to 0..100.
    ''' </summary>
    Private Property MinorIndex() As Integer
        Get
            Return m_MinorIndex
        End Get
        Set(ByVal value As Integer)
            If value < 0 Then value = 0
            If value > 100 Then value = 100
            If m_MinorIndex <> value Then
                If Now.Subtract(OldRaiseEventTime).TotalMilliseconds > 150 Then
                    RaiseEvent Progress(ProgressWort, MainIndex, value)
                    OldRaiseEventTime = Now
                End If
            End If
            m_MinorIndex = value
        End Set
    End Property
#End Region

    Private Property ProgressWort() As String
        Get
            Return m_ProgressWort
        End Get
        Set(ByVal value As String)
            If m_ProgressWort <> value Then
                ' The label is forced through the 150 ms throttle when it is empty or when both
                ' index fields are zero; CalcIpi clears the index fields directly just before its
                ' 'Init' and 'DONE' labels so that both are raised.
                If Now.Subtract(OldRaiseEventTime).TotalMilliseconds > 150 Or value.Length = 0 Or (m_MainIndex = 0 And m_MinorIndex = 0) Then
                    RaiseEvent Progress(value, MainIndex, MinorIndex)
                    OldRaiseEventTime = Now
                End If
            End If
            m_ProgressWort = value
        End Set
    End Property

    ''' <summary>
    ''' Rasiert, wenn sich das Objekt mit sich selbst beschäftigt 
    ''' </summary>
    ''' <remarks></remarks>
    Public Event Progress(ByVal Wort As String, ByVal MainIndex As Integer, ByVal MinorIndex As Integer)
#End Region
    Private m_IpiAnalyseValue As Integer
    ''' <summary>
    ''' Copy of the difference image produced by step 8 of CalcIpi, kept after the call returns.
    ''' </summary>
    Private m_IpiAnalyseArray() As Byte
    ''' <summary>
    ''' Set by the caller to stop work; PixelManipulationCalc, BackGroundBlur, NoiseReduction,
    ''' DoRotate and the colour helpers poll it. CalcIpi resets it to False at its start, so it only
    ''' takes effect when set while a run is in progress.
    ''' </summary>
    Private m_CancelOperation As Boolean
    ''' <summary>
    ''' Ermöglicht den vollständiges Stoppen Ihrer Operation
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CancelOperation() As Boolean
        Get
            Return m_CancelOperation
        End Get
        Set(ByVal Value As Boolean)
            m_CancelOperation = Value
        End Set
    End Property

    Public ReadOnly Property IpiAnalyseValue() As Integer
        Get
            Return m_IpiAnalyseValue
        End Get
    End Property
    ''' <summary>
    ''' Liefert einen Wert, ob eine Bearbeitung stattfindet
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsBusy() As Boolean
        Get
            Return DoCopyIsActive
        End Get
    End Property

    ''' <summary>
    ''' Die Methode, mit dem Ipi berechnet wird
    ''' </summary>
    ''' <param name="bmSrc">das zu bearbeitende Bitmap</param>
    ''' <param name="PixelValue">der Anteil, der in das Bild eingearbeitet werden soll</param>
    ''' <param name="Angle">der Winkel, angeben in 360 Grad</param>
    ''' <param name="SpeedMode">der Berechnungmodus</param>
    ''' <param name="Adjust">Einstellungen Sekundärfarbe, Glättung</param>
    ''' <remarks></remarks>
    Public Function CalcIpi(ByVal bmSrc As Bitmap, ByVal PixelValue As Single, ByVal Angle As Single, _
                            ByVal SpeedMode As SpeedModeEnum, ByVal BackgroundMode As Boolean, ByVal Adjust() As Integer) As Bitmap
        ' A missing bitmap is reported through Progress and yields Nothing before the busy flag is
        ' touched.
        If bmSrc Is Nothing Then
            RaiseEvent Progress("NO IMAGE", 0, 0)
            Return Nothing
        End If
        ' This check and the flag set below sit outside the Try, so a rejected second call returns
        ' without its Finally clearing the flag of the run still in progress.
        If DoCopyIsActive Then Return Nothing
        DoCopyIsActive = True
        Try

        Dim actionIndex As Integer = 0
        ' Number of counted steps for the chosen mode, used to turn actionIndex into a percentage;
        ' MainIndex clamps the result at 100.
        Dim totalActions As Integer = 14
        Dim sw As New Stopwatch
        Dim mImgInfo As String = ""
        Dim mImgTime As Integer
        Dim newStartTime As Date = Now

        ' With DebugInfo on, each step writes its duration to the debug output; mImgTime and
        ' mImgInfo keep the slowest step and its label for the final DONE message.
        Dim DebugInfo As Boolean = True
        ' -1 means the whole image. In Quickest mode the sharpening and difference steps touch
        ' only a circle of half the source's shorter side around the centre of the rotated image,
        ' for example radius 200 for an 800x400 source.
        Dim RadiusToCalc As Integer = -1
        Dim bmResult As Bitmap = Nothing

        ' A missing Adjust becomes 16 zeros; Adjust(6), Adjust(9) and Adjust(11) override the step
        ' 6 blur strength, the step 9 background blur strength and the step 11 contrast, but only
        ' when positive.
        If Adjust Is Nothing Then Adjust = New Integer(15) {}
        ' Clears any earlier cancel request, so a cancel set before the call has no effect on this
        ' run.
        CancelOperation = False

        If SpeedMode = SpeedModeEnum.GoodQuality Then
            totalActions = 13
        End If
        If SpeedMode = SpeedModeEnum.BestQuality Then
            totalActions = 14
        End If
        If SpeedMode = SpeedModeEnum.Quickest Then
            totalActions = 8
        End If
        If SpeedMode = SpeedModeEnum.BetterQuick Then
            totalActions = 12
        End If
        If BackgroundMode Then
            totalActions = totalActions + 1
        End If
        If SpeedMode = SpeedModeEnum.Quickest Then
            RadiusToCalc = System.Math.Min(bmSrc.Height, bmSrc.Width) * 0.5
        End If

        '****************************************************
        '***************** im Main-Loop *********************

        m_MainIndex = 0
        ' The index fields are cleared directly, bypassing the setters, so the following 'Init'
        ' label counts as a fresh start and is raised regardless of the 150 ms throttle.
        m_MinorIndex = 0
        ProgressWort = "Init"
        sw.Start()
        'Aktuelle Größe merken
        Dim OriginalBitmapSize As Size = bmSrc.Size
        ' The caller's bitmap is remembered by reference so later disposal can tell it apart from
        ' the copies made here; the original size drives the final crop.
        Dim OriginalBitmap As Bitmap = bmSrc

        '*** bmSrc drehen
        ProgressWort = "STEP 01 (ROT)"
        actionIndex += 1
        MainIndex = (actionIndex / totalActions) * 100
        ' Rotation enlarges the canvas to the bounding box of the rotated image with a mid-gray
        ' fill, for example 100x100 at 45 degrees becomes 141x141, so all array steps below work
        ' on the larger size.
        bmSrc = Me.DoRotate(bmSrc, Angle, Nothing, SpeedMode = SpeedModeEnum.Quickest)
        sw.Stop()
        If DebugInfo Then Debug.WriteLine("CalcIpi:" & ProgressWort & ": " & sw.ElapsedMilliseconds & "ms")
        If mImgTime < sw.ElapsedMilliseconds Then mImgTime = sw.ElapsedMilliseconds : mImgInfo = ProgressWort
        sw.Reset()

        '*** Array erstellen
        sw.Start()
        ProgressWort = "STEP 02 (ARR)"
        actionIndex += 1
        MainIndex = (actionIndex / totalActions) * 100
        Dim ImgArray() As Byte
        ' All pixel operations below work on this 24 bpp byte array; bmSrc.Size is passed along
        ' with it so PixelManipulationCalc can compute the row stride.
        ImgArray = BitmapDataToArray(bmSrc, PixelFormat.Format24bppRgb)
        sw.Stop()
        If DebugInfo Then Debug.WriteLine("CalcIpi:" & ProgressWort & ": " & sw.ElapsedMilliseconds & "ms")
        If mImgTime < sw.ElapsedMilliseconds Then mImgTime = sw.ElapsedMilliseconds : mImgInfo = ProgressWort
        sw.Reset()

        '*** bmSrc Schärfen
        sw.Start()
        ProgressWort = "STEP 03 (SHP)"
        actionIndex += 1
        MainIndex = (actionIndex / totalActions) * 100
        Dim PixelCalcValue(2) As Integer
        PixelCalcValue(0) = CalcIndexEnum.Sharp
        PixelCalcValue(1) = 1
        ' The Sharp case takes its factor from Value(1) alone: 1 / 100 gives 0.01, so each channel
        ' moves by one hundredth of its difference to the pixel one row above.
        PixelCalcValue(2) = 10000
        If SpeedMode = SpeedModeEnum.Quickest Then PixelCalcValue(2) = 5500
        PixelManipulationCalc(ImgArray, Nothing, bmSrc.Size, PixelFormat.Format24bppRgb, PixelCalcValue, RadiusToCalc)
        sw.Stop()
        If DebugInfo Then Debug.WriteLine("CalcIpi:" & ProgressWort & ": " & sw.ElapsedMilliseconds & "ms")
        If mImgTime < sw.ElapsedMilliseconds Then mImgTime = sw.ElapsedMilliseconds : mImgInfo = ProgressWort
        sw.Reset()

        '*** CleanCopy machen
        sw.Start()
        ProgressWort = "STEP 04 (CLN)"
        actionIndex += 1
        MainIndex = (actionIndex / totalActions) * 100
        ' ImgArray2 keeps the sharpened image before the row repetition of step 5; step 7 blurs it
        ' and step 8 combines it with ImgArray.
        Dim ImgArray2() As Byte = ImgArray.Clone
        sw.Stop()
        If DebugInfo Then Debug.WriteLine("CalcIpi:" & ProgressWort & ": " & sw.ElapsedMilliseconds & "ms")
        If mImgTime < sw.ElapsedMilliseconds Then mImgTime = sw.ElapsedMilliseconds : mImgInfo = ProgressWort
        sw.Reset()

        '*** Ipi machen 
        sw.Start()
        ProgressWort = "STEP 05 (IPI)"
        actionIndex += 1
        MainIndex = (actionIndex / totalActions) * 100

        ' PixelValue is scaled by 1000 because Value holds integers, and IpiZeilen
        ' divides it back, so 2.5 becomes 2500 and then 2.5 rows.
        PixelCalcValue = New Integer() {CalcIndexEnum.IpiRows, PixelValue * 1000}
        PixelManipulationCalc(ImgArray, Nothing, bmSrc.Size, PixelFormat.Format24bppRgb, PixelCalcValue)
        sw.Stop()
        If DebugInfo Then Debug.WriteLine("CalcIpi:" & ProgressWort & ": " & sw.ElapsedMilliseconds & "ms")
        If mImgTime < sw.ElapsedMilliseconds Then mImgTime = sw.ElapsedMilliseconds : mImgInfo = ProgressWort
        sw.Reset()
        '*** Hintergrund Blur 
        sw.Start()
        ProgressWort = "STEP 06 (BR-I)"
        If SpeedMode <> SpeedModeEnum.Quickest Then
            actionIndex += 1
            MainIndex = (actionIndex / totalActions) * 100
            ' Strength is PixelValue / 3.3 as a percentage, at least 100; Blur does nothing for
            ' 100 or less, so PixelValue 3 (91, raised to 100) leaves ImgArray unblurred, while
            ' 6.6 gives 200, a blend factor of 0.5.
            PixelCalcValue = New Integer() {CalcIndexEnum.BlurInternal, 2, (PixelValue / 3.3) * 100}
            If PixelCalcValue(2) < 100 Then PixelCalcValue(2) = 100
            If Adjust(6) > 0 Then PixelCalcValue(2) = Adjust(6)
            ' Blur replaces the array passed ByRef and rewrites PixelCalcValue with a minimum and
            ' maximum, which is why every step builds a fresh option array.
            Blur(ImgArray, Nothing, bmSrc.Size, PixelFormat.Format24bppRgb, PixelCalcValue)
            sw.Stop()
            If DebugInfo Then Debug.WriteLine("CalcIpi:" & ProgressWort & ": " & sw.ElapsedMilliseconds & "ms")
            If mImgTime < sw.ElapsedMilliseconds Then mImgTime = sw.ElapsedMilliseconds : mImgInfo = ProgressWort
            sw.Reset()
            sw.Start()
        End If


        ProgressWort = "STEP 07 (BR-R)"
        If SpeedMode <> SpeedModeEnum.Quickest Then
            actionIndex += 1
            MainIndex = (actionIndex / totalActions) * 100
            PixelCalcValue = New Integer() {CalcIndexEnum.BlurInternal, 2, 0}
            ' PixelValue 8 gives 200, a blend factor of 0.5. A PixelValue of 4 or less leaves
            ' ImgArray2 unblurred. BetterQuick always blurs with 400, a blend factor of 0.75.
            PixelCalcValue(2) = PixelValue / 4 * 100
            If SpeedMode = SpeedModeEnum.BetterQuick Then PixelCalcValue(2) = 400
            Blur(ImgArray2, Nothing, bmSrc.Size, PixelFormat.Format24bppRgb, PixelCalcValue)
            sw.Stop()
            If DebugInfo Then Debug.WriteLine("CalcIpi:" & ProgressWort & ": " & sw.ElapsedMilliseconds & "ms")
            If mImgTime < sw.ElapsedMilliseconds Then mImgTime = sw.ElapsedMilliseconds : mImgInfo = ProgressWort
            sw.Reset()
            sw.Start()
        End If


        '*** Unscharfer zur scharfen Ebene verrechnen 
        ProgressWort = "STEP 08 (DFF)"
        actionIndex += 1
        MainIndex = (actionIndex / totalActions) * 100
        ' DifferenceGray maps each channel to 128 - a/2 + b/2 with a from ImgArray and b from
        ' ImgArray2, so equal pixels give 128 and a=100, b=160 gives 158; Value(1)=0 keeps the
        ' channels separate and Value(2)=100 leaves saturation alone.
        PixelCalcValue = New Integer() {CalcIndexEnum.DifferenceGray, 0, 100}
        PixelManipulationCalc(ImgArray, ImgArray2, bmSrc.Size, PixelFormat.Format24bppRgb, PixelCalcValue, RadiusToCalc)
        ' After the call Value(0) holds the lowest unclamped channel value computed in the pass.
        Dim mVerteilungsFaktor As Integer = PixelCalcValue(0)
        m_IpiAnalyseArray = ImgArray.Clone
        sw.Stop()
        If DebugInfo Then Debug.WriteLine("CalcIpi:" & ProgressWort & ": " & sw.ElapsedMilliseconds & "ms")
        If mImgTime < sw.ElapsedMilliseconds Then mImgTime = sw.ElapsedMilliseconds : mImgInfo = ProgressWort
        sw.Reset()


        '**** Durchschnittlichen Hintergrundpixel berechnen und ausgleichen
        sw.Start()
        If BackgroundMode Then
            ProgressWort = "STEP 09 (BCK-BR)"
            actionIndex += 1
            MainIndex = (actionIndex / totalActions) * 100
            ' Strength is 400 times PixelValue unless Adjust(9) is positive; PixelValue 2 gives
            ' 800, a blend factor of 1 - 100/800 = 0.875 per blur pass.
            PixelCalcValue = New Integer() {999, 400 * PixelValue}
            If Adjust(9) > 0 Then PixelCalcValue(1) = Adjust(9)
            ' Inverts those pixels of ImgArray whose heavily blurred surroundings are darker than
            ' mid-gray.
            BackGroundBlur(ImgArray, bmSrc.Size, PixelFormat.Format24bppRgb, PixelCalcValue(1))
            mVerteilungsFaktor = PixelCalcValue(0)
            sw.Stop()
            If DebugInfo Then Debug.WriteLine("CalcIpi:" & ProgressWort & ": " & sw.ElapsedMilliseconds & "ms")
            If mImgTime < sw.ElapsedMilliseconds Then mImgTime = sw.ElapsedMilliseconds : mImgInfo = ProgressWort
            sw.Reset()
            sw.Start()
        End If

        '*** Farbwerte expandieren 
        If SpeedMode = SpeedModeEnum.GoodQuality Or SpeedMode = SpeedModeEnum.BestQuality Then
            ProgressWort = "STEP 10 (EXP-C)"
            actionIndex += 1
            MainIndex = (actionIndex / totalActions) * 100
            ' Options: tolerance 28 around the target gray 128,128,128 in Value(5..7); Value(3)=1
            ' inverts the selection, so pixels away from mid-gray are spread; Value(2)/100 is the
            ' spread distance, so PixelValue 2.5 gives 50 and thus 0.5.
            PixelCalcValue = New Integer() {CalcIndexEnum.ExpandColor, 28, (PixelValue / 5) * 100, 1, 0, 128, 128, 128}
            PixelManipulationCalc(ImgArray, Nothing, bmSrc.Size, PixelFormat.Format24bppRgb, PixelCalcValue)
            mVerteilungsFaktor = PixelCalcValue(0)
            sw.Stop()
            If DebugInfo Then Debug.WriteLine("CalcIpi:" & ProgressWort & ": " & sw.ElapsedMilliseconds & "ms")
            If mImgTime < sw.ElapsedMilliseconds Then mImgTime = sw.ElapsedMilliseconds : mImgInfo = ProgressWort
            sw.Reset()
            sw.Start()
        End If

        '*** Kontrast anpassen
        ProgressWort = "STEP 11 (CON)"
        If SpeedMode <> SpeedModeEnum.Quickest Then
            actionIndex += 1
            MainIndex = (actionIndex / totalActions) * 100
            ' Contrast 160 is a factor of 1.6: each channel moves away from 128 by 60 percent of
            ' its distance, so 200 becomes 243.2, stored as 243, and 50 becomes 3.
            PixelCalcValue = New Integer() {CalcIndexEnum.Contrast, 160}
            If Adjust(11) > 0 Then PixelCalcValue(1) = Adjust(11)
            PixelManipulationCalc(ImgArray, Nothing, bmSrc.Size, PixelFormat.Format24bppRgb, PixelCalcValue)
            mVerteilungsFaktor = PixelCalcValue(0)
            sw.Stop()
            If DebugInfo Then Debug.WriteLine("CalcIpi:" & ProgressWort & ": " & sw.ElapsedMilliseconds & "ms")
            If mImgTime < sw.ElapsedMilliseconds Then mImgTime = sw.ElapsedMilliseconds : mImgInfo = ProgressWort
            sw.Reset()
            sw.Start()
        End If

        '**** Rauschreduzierung 
        ProgressWort = "STEP 12 (NOS)"
        If SpeedMode = SpeedModeEnum.BestQuality Then
            actionIndex += 1
            MainIndex = (actionIndex / totalActions) * 100
            ' PixelValue becomes the search distance and 5 the quantisation step of
            ' NoiseReduction; both are converted to Byte there, so a PixelValue above 255 raises
            ' an overflow error.
            PixelCalcValue = New Integer() {CalcIndexEnum.NoiseReduction, PixelValue, 5}
            PixelManipulationCalc(ImgArray, Nothing, bmSrc.Size, PixelFormat.Format24bppRgb, PixelCalcValue)
            sw.Stop()
            If DebugInfo Then Debug.WriteLine("CalcIpi:" & ProgressWort & ": " & sw.ElapsedMilliseconds & "ms")
            If mImgTime < sw.ElapsedMilliseconds Then mImgTime = sw.ElapsedMilliseconds : mImgInfo = ProgressWort
            sw.Reset()
            sw.Start()
        End If


        '***************  bmTrg wiederherstellen *********************
        ProgressWort = "STEP 13 (ARR)"
        actionIndex += 1
        MainIndex = (actionIndex / totalActions) * 100
        Dim bmRotated As Bitmap = bmSrc
        ' The byte array becomes a bitmap again, still at the enlarged rotated size.
        bmSrc = ArrayToBitmapData(ImgArray, bmSrc.Size, PixelFormat.Format24bppRgb)
        ' The rotated copy of step 1 is released. After an early cancel DoRotate returned the
        ' caller's bitmap, which stays.
        If bmRotated IsNot OriginalBitmap Then bmRotated.Dispose()
        sw.Stop()
        If DebugInfo Then Debug.WriteLine("CalcIpi:" & ProgressWort & ": " & sw.ElapsedMilliseconds & "ms")
        If mImgTime < sw.ElapsedMilliseconds Then mImgTime = sw.ElapsedMilliseconds : mImgInfo = ProgressWort
        sw.Reset()


        '******** Zurückdrehen 
        sw.Start()
        ProgressWort = "STEP 14 (ROT)"
        actionIndex += 1
        MainIndex = (actionIndex / totalActions) * 100
        bmRotated = bmSrc
        ' Rotating back enlarges the canvas again, for example 141x141 at -45 degrees (trimmed to
        ' 315) becomes about 199x199, with the image centred.
        bmSrc = Me.DoRotate(bmSrc, -Angle, Nothing, SpeedMode = SpeedModeEnum.Quickest)
        ' The intermediate bitmap is released once the back-rotation has produced a new one; after
        ' a cancel DoRotate hands back the same object, which is then kept.
        If bmRotated IsNot bmSrc Then bmRotated.Dispose()
        sw.Stop()
        If DebugInfo Then Debug.WriteLine("CalcIpi:" & ProgressWort & ": " & sw.ElapsedMilliseconds & "ms")
        If mImgTime < sw.ElapsedMilliseconds Then mImgTime = sw.ElapsedMilliseconds : mImgInfo = ProgressWort
        sw.Reset()
        sw.Start()

        '******************* Bild abschließend fertig machen ****************
        ProgressWort = "STEP 15 (DRW)"
        actionIndex += 1
        MainIndex = (actionIndex / totalActions) * 100

        ' The crop takes the centred area of the original size: for a width of 199 and an original
        ' of 100, X is 99 / 2 = 49.5, which the Integer conversion rounds to 50.
        Dim rec As New Rectangle() With {.X = ((bmSrc.Width - OriginalBitmapSize.Width) / 2), _
                                         .Y = ((bmSrc.Height - OriginalBitmapSize.Height) / 2), _
                                         .Width = OriginalBitmapSize.Width, .Height = OriginalBitmapSize.Height}
        'Hier könnte man ruhig ein bmTrg nehmen, das Ergebnis reicht, das Bild dann nur in einem Picbox anzeigen
        bmResult = New Bitmap(rec.Width, rec.Height, bmSrc.PixelFormat)
        ' NearestNeighbor with equal source and target sizes copies the pixels one to one, with no
        ' resampling.
        Using g As Graphics = Graphics.FromImage(bmResult)
            'Speedmodus
            g.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
            g.SmoothingMode = SmoothingMode.None
            g.DrawImage(bmSrc, New Rectangle(0, 0, rec.Width, rec.Height), rec, GraphicsUnit.Pixel)
        End Using
        ' Only bmResult leaves the method; the back-rotated canvas is released here.
        bmSrc.Dispose()
        sw.Stop()
        If DebugInfo Then Debug.WriteLine("CalcIpi:" & ProgressWort & ": " & sw.ElapsedMilliseconds & "ms")
        If mImgTime < sw.ElapsedMilliseconds Then mImgTime = sw.ElapsedMilliseconds : mImgInfo = ProgressWort
        sw.Reset()

        '****************************************************
        '***************** ENDE, ProgressBar zurücksetzen ****
        sw.Start()
        m_MainIndex = 0
        m_MinorIndex = 0
        ' Total time is rounded to a tenth of a second and followed on a second line by the
        ' slowest step and its duration in milliseconds.
        ProgressWort = "DONE in " & _
            Math.Round(Now.Subtract(newStartTime).TotalSeconds, 1) _
            & "s" & vbCrLf & "Max: " & mImgInfo & " " & mImgTime & "ms"
        Return bmResult
        Finally
            ' Cleared at the end of every run, also when a step throws; IsBusy reports this flag.
            DoCopyIsActive = False
        End Try
    End Function
    ''' <summary>
    ''' Erzeugt eine Analyse des IPI-Wertes und speichert das Ergebnis in die Eigenschaft IpiAnalyseValue
    ''' </summary>
    ''' <param name="Arr"></param>
    ''' <param name="ImgSize"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CalcIpiAnalyseValue(ByVal Arr() As Byte, ByVal ImgSize As Size) As Integer
        ' Measures how colourful the middle of the image is: the array is scaled to 32x32, blurred
        ' with factor 1 - 100/1000 = 0.9, and two neighbouring pixels at the array's midpoint are
        ' averaged per channel.
        Dim FullBitmap As Bitmap = ArrayToBitmapData(Arr, ImgSize, PixelFormat.Format24bppRgb)

        Dim SmallBitmap As New Bitmap(32, 32, PixelFormat.Format24bppRgb)
        Using g As Graphics = Graphics.FromImage(SmallBitmap)
            g.InterpolationMode = InterpolationMode.HighQualityBilinear
            g.DrawImage(FullBitmap, New Rectangle(0, 0, SmallBitmap.Width, SmallBitmap.Height), New Rectangle(0, 0, FullBitmap.Width, FullBitmap.Height), GraphicsUnit.Pixel)
        End Using
        FullBitmap.Dispose()

        Arr = BitmapDataToArray(SmallBitmap, PixelFormat.Format24bppRgb)

        Dim BlurOptions(2) As Integer
        BlurOptions(0) = CalcIndexEnum.BlurInternal
        BlurOptions(1) = 2
        BlurOptions(2) = 1000
        Blur(Arr, Nothing, SmallBitmap.Size, SmallBitmap.PixelFormat, BlurOptions)
        ' Half the length of a 32x32 24 bpp array with 96-byte rows is 1536, the first pixel of
        ' row 16.
        Dim NewLineIndex As Integer = Arr.Length / 2
        Dim Channel0 As Integer = 0.5 * Arr(NewLineIndex + 0) + 0.5 * Arr(NewLineIndex + 0 + 3)
        Dim Channel1 As Integer = 0.5 * Arr(NewLineIndex + 1) + 0.5 * Arr(NewLineIndex + 1 + 3)
        Dim Channel2 As Integer = 0.5 * Arr(NewLineIndex + 2) + 0.5 * Arr(NewLineIndex + 2 + 3)
        Dim mLow As Integer = Math.Min(Channel0, Channel1)
        mLow = Math.Min(Channel0, Channel2)
        mLow = Math.Min(mLow, Channel1)
        Dim mHigh As Integer = Math.Max(Channel0, Channel1)
        mHigh = Math.Max(Channel0, Channel2)
        mHigh = Math.Max(mHigh, Channel1)
        ' The spread between the highest and lowest channel is scaled by 10 and capped at 255:
        ' channels 120, 126, 130 give 100, and any spread of 26 or more gives 255.
        Dim IpiAnalyseValue As Integer = mHigh - mLow
        IpiAnalyseValue *= 10
        If IpiAnalyseValue > 255 Then IpiAnalyseValue = 255
        Return IpiAnalyseValue
    End Function

    ''' <summary>
    ''' Die Version mit einem MinorProgress
    ''' Sie verbaucht am meisten Zeit, bringt aber auch in die kreativen Fälle die besten Ergebnisse
    ''' </summary>
    ''' <param name="ImgArray">das Bitmap als Array, das geändert werden soll</param>
    ''' <param name="ImageSize">die Größe des Bildes</param>
    ''' <param name="PixelValue">der Farbanteil des überlagernden Bildes (nach Blur)</param>
    ''' <param name="Stride">Die Bildbreite in Byte</param>
    ''' <remarks></remarks>
    Private Function IpiZeilen(ByRef ImgArray() As Byte, ByVal ImageSize As Size, ByVal Stride As Integer, ByVal BitsPerPixel As Integer, _
                               ByVal PixelValue As Single) As Integer
        ' 3 Faktoren, aber erst2 klären
        Dim ZeileFaktor As Single = 0 ' von Bedeutung
        ' Two counters walk the rows with period PixelValue: ZeileIndex marks the row repeated
        ' into ImgArray, and FaktorRowIndex, offset by half a period, marks the row copied into
        ' NewArray.
        Dim ZeileIndex As Single = 0 ' von Bedeutung
        Dim FaktorRowChooser As Single = PixelValue / 2 ' Nur erstmal bei der Hälfte anfangen
        Dim FaktorRowIndex As Single = 0 ' wird automatisch berechnet
        Dim NewArray() As Byte = New Byte(ImgArray.Length - 1) {} ' ansonsten werden die Farben mixen und Zeilen sind nicht mehr zu erkennen
        ' Example for PixelValue 2: ZeileIndex becomes 1, 3, 5, so row 2 is overwritten with row 1
        ' and row 4 with row 3; FaktorRowIndex becomes 0, 2, 4, so NewArray row 1 receives row 0
        ' and row 3 receives row 2. A period of 2.5 alternates gaps of 2 and 3 rows.
        For Index As Integer = 0 To ImageSize.Height - 1
            ZeileFaktor += 1
            FaktorRowChooser += 1
            If ZeileFaktor >= PixelValue Then ZeileFaktor -= PixelValue : ZeileIndex = Index
            If FaktorRowChooser >= PixelValue Then FaktorRowChooser -= PixelValue : FaktorRowIndex = Index
            ' Ziehen
            If Index * Stride + Stride < ImgArray.Length - 1 Then
                If ZeileIndex < Index Then ' und für die Zeile, die nicht kopiert wird, nur wenn sich was geändert hat 
                    System.Buffer.BlockCopy(ImgArray, ZeileIndex * Stride, ImgArray, Index * Stride, Stride)
                End If
                If FaktorRowIndex < Index Then
                    System.Buffer.BlockCopy(ImgArray, FaktorRowIndex * Stride, NewArray, Index * Stride, Stride)
                End If
            End If
        Next

        Dim ChangeArt As Boolean
        Dim MaxChangeValue As Integer
        ' ChangeArt is decided from the first row only: if no byte there differs by 128 or more
        ' between ImgArray and NewArray, the blend below uses the inverted NewArray.
        For ByteIndex As Integer = 0 To Stride
            Dim mValue As Integer = Math.Abs(CInt(ImgArray(ByteIndex)) - NewArray(ByteIndex))
            If MaxChangeValue < mValue Then MaxChangeValue = mValue
        Next
        If MaxChangeValue < 128 Then ChangeArt = True

        ' The inverted blend gives a difference picture: bytes 100 and 100 give 50 + 77.5 = 127.5,
        ' stored as 128 by the Byte conversion, while the plain blend averages the two; the last
        ' BitsPerPixel bytes are not blended.
        For ByteIndex As Integer = 0 To ImgArray.Length - BitsPerPixel - 1
            If ChangeArt Then
                ImgArray(ByteIndex) = (ImgArray(ByteIndex + 0) * 0.5 + (255 - NewArray(ByteIndex)) * 0.5)
            Else
                ImgArray(ByteIndex + 0) = (ImgArray(ByteIndex + 0) * 0.5 + NewArray(ByteIndex + 0) * 0.5)
            End If
        Next
        ' Return Nothing yields 0, which PixelManipulationCalc passes on as success.
        Return Nothing
    End Function
    ''' <summary>
    ''' Builds a blur from one-directional BlurInternal passes of PixelManipulationCalc. Value(1)
    ''' picks the mode: 0 runs a horizontal and a vertical pass on the reversed array and again on
    ''' the restored one, 1 runs two horizontal passes, 2 runs two vertical passes. Reversing the
    ''' whole array makes the second pass smooth from the opposite corner, balancing the trail a
    ''' one-sided filter leaves. Value(2) is the strength; 100 or less returns 0 without changes.
    ''' </summary>
    Public Function Blur(ByRef ImgArray() As Byte, ByVal ImgArray2() As Byte, ByVal ImageSize As Size, _
                        ByVal PixelFormat As PixelFormat, ByRef Value() As Integer) As Integer
        Dim VerySmall As Boolean
        Dim Hold As Integer = 0
        ' Each pass gets a fresh clone of the caller's options, because PixelManipulationCalc
        ' overwrites Value(0) and Value(1) with the minimum and maximum it found.
        Dim CpValue() As Integer = Value.Clone
        If Value(1) = 0 Then VerySmall = True
        If Value(2) <= 100 Then Return Nothing
        If VerySmall Then
            Array.Reverse(ImgArray)
            Value = CpValue.Clone
            Value(0) = CalcIndexEnum.BlurInternal
            Value(1) = 0
            Hold = PixelManipulationCalc(ImgArray, ImgArray2, ImageSize, PixelFormat, Value)
            Value = CpValue.Clone
            Value(0) = CalcIndexEnum.BlurInternal
            Value(1) = 1
            Hold = PixelManipulationCalc(ImgArray, ImgArray2, ImageSize, PixelFormat, Value)
            Array.Reverse(ImgArray)
            Value = CpValue.Clone
            Value(0) = CalcIndexEnum.BlurInternal
            Value(1) = 0
            Hold = PixelManipulationCalc(ImgArray, ImgArray2, ImageSize, PixelFormat, Value)
            Value = CpValue.Clone
            Value(0) = CalcIndexEnum.BlurInternal
            Value(1) = 1
            Hold = PixelManipulationCalc(ImgArray, ImgArray2, ImageSize, PixelFormat, Value)
        End If
        If Not VerySmall Then
            If Value(1) = 1 Then ' Zeile simulieren
                Array.Reverse(ImgArray)
                Value = CpValue.Clone
                Value(0) = CalcIndexEnum.BlurInternal
                Value(1) = 0
                Hold = PixelManipulationCalc(ImgArray, ImgArray2, ImageSize, PixelFormat, Value)
                ' Reversing a second time restores the original orientation before the pass that
                ' smooths in the other direction.
                Array.Reverse(ImgArray)
                Value = CpValue.Clone
                Value(0) = CalcIndexEnum.BlurInternal
                Value(1) = 0
                Hold = PixelManipulationCalc(ImgArray, ImgArray2, ImageSize, PixelFormat, Value)
            End If
            ' Mode 2 keeps Value(0) from the caller, so with BlurInternal it runs vertical passes;
            ' Nothing as the second array suffices because BlurInternal does not read it.
            If Value(1) = 2 Then ' Soft 
                Array.Reverse(ImgArray)
                Value = CpValue.Clone
                Value(1) = 1
                Hold = PixelManipulationCalc(ImgArray, Nothing, ImageSize, PixelFormat, Value)
                Array.Reverse(ImgArray)
                Value = CpValue.Clone
                Value(1) = 1
                Hold = PixelManipulationCalc(ImgArray, Nothing, ImageSize, PixelFormat, Value)
            End If
        End If
        ' Returns the last pass's result code; the caller's Value array has been replaced by that
        ' pass's options, holding its minimum and maximum.
        Return Hold
    End Function

    ''' <summary>
    ''' Same as the full overload with RadiusToCalc -1, so every pixel is processed.
    ''' </summary>
    Public Function PixelManipulationCalc(ByRef ImgArray() As Byte, ByVal ImgArray2() As Byte, ByVal ImageSize As Size, _
                                          ByVal PixelFormat As PixelFormat, ByRef Value() As Integer) As Integer
        Return PixelManipulationCalc(ImgArray, ImgArray2, ImageSize, PixelFormat, Value, -1)
    End Function

    ''' <summary>
    ''' Manipuliert einen Pixel
    ''' </summary>
    ''' <param name="ImgArray">das Bitmap als Array, das geändert werden soll</param>
    ''' <param name="ImgArray2">Die Zwischendatenspeicherung für die Operationen CalcIndexEnum.DifferenceGray und CalcIndexEnum.IpiDifference; sonst null</param>
    ''' <param name="ImageSize">Die Bildgröße als Size</param>
    ''' <param name="PixelFormat">Das Pixelformat (16bit wird nicht unterstützt)</param>
    ''' <param name="Value">die Werte für die Pixelmanipulation; bei Rückkehr sind Value(0) und Value(1) mit dem kleisten und größten Farbwert gefüllt</param>
    ''' <param name="RadiusToCalc">der Radius um das Bild-Zentrum in dem eine Manipulation stattfindet; -1 für kein Begrenzung</param>
    ''' <returns>den Fehlercode oder 0 bei Erfolg</returns>
    ''' <remarks></remarks>
    Public Function PixelManipulationCalc(ByRef ImgArray() As Byte, ByVal ImgArray2() As Byte, ByVal ImageSize As Size, _
                                          ByVal PixelFormat As PixelFormat, ByRef Value() As Integer, ByVal RadiusToCalc As Integer) As Integer
        ' Negative codes report bad input: -1 no array or unreadable Value(0), -2 and -3 a zero
        ' size, -4 no options, -5 a pending cancel or, for the two-array operations, a missing
        ' second array, -6 arrays of different length.
        If ImgArray Is Nothing Then Return -1
        If ImageSize.Width <= 0 Then Return -2
        If ImageSize.Height <= 0 Then Return -3
        If Value Is Nothing Then Return -4
        If m_CancelOperation Then Return -5
        Dim Rc, Gc, Bc As Byte
        Dim RNew, GNew, BNew, Stride, newIndex, MinArrayValue, MaxArrayValue As Integer
        Dim wr, wg, wb As Integer
        Dim CalcIndex As CalcIndexEnum
        Dim indexStep As Integer = 1 ' ein Wert, um auch Pixel überspringen zu können
        ' Results go into ImgArrayCopy, which replaces ImgArray after the pass, so most cases read
        ' unchanged source values while BlurInternal reads neighbours already written to the copy.
        Dim ImgArrayCopy() As Byte
        Dim FactorBuffer As Single = 0
        Dim rndValue As Single
        Dim PixelValue As Single
        Dim ActualRowFaktor As Single
        Dim LastTimeModifiedIPIRowIndex As Date = Now
        ' Minimum and maximum start at -1 as an unset mark; they track unclamped channel results,
        ' so they can lie outside 0..255, for example -77 for a zero channel at contrast 1.6.
        MinArrayValue = -1
        MaxArrayValue = -1
        'Variablen definieren
        Dim PicCenter As Point
        With ImageSize
            ' Centre for the RadiusToCalc circle, for example (50, 50) for a 100x100 image.
            PicCenter = New Point(.Width / 2, .Height / 2)
        End With
        Dim lastArrayIndex As Integer = UBound(ImgArray)
        'Arraysize anpassen
        ReDim ImgArrayCopy(lastArrayIndex)
        Dim bpp As Integer = BytesInPixelFormat(PixelFormat)
        ' Pixel offsets below are y * Stride + x * bpp, so Stride must be the real row length of
        ' ImgArray.
        Stride = GetScanline(ImageSize, PixelFormat)
        'zugehörige Werte festlegen
        Try
            CalcIndex = Value(0)
        Catch ex As Exception
            Return -1
        End Try
        ' Factors are scaled from integers: Value(1)=150 means 1.5 for Contrast and Brightness;
        ' BlurInternal turns Value(2) into 1 - 100/Value(2), so 200 gives 0.5, 400 gives 0.75 and
        ' 100 gives 0.
        Select Case CalcIndex
            Case CalcIndexEnum.ChangeColor
                PixelValue = Value(1)
            Case CalcIndexEnum.Add, CalcIndexEnum.Substract
                PixelValue = Value(1) / 100
            Case CalcIndexEnum.Sharp
                PixelValue = Value(1) / 100

            Case CalcIndexEnum.Sharp2
                PixelValue = Value(2) / 100

            Case CalcIndexEnum.BlurInternal
                PixelValue = 1 - (1 / (Value(2) / 100))

            ' Blur and IpiRows hand the whole job to their own methods and return those codes
            ' without entering the pixel loop below.
            Case CalcIndexEnum.Blur
                Return Blur(ImgArray, ImgArray2, ImageSize, PixelFormat, Value)

            Case CalcIndexEnum.IpiRows
                Return IpiZeilen(ImgArray, ImageSize, Stride, bpp, Value(1) / 1000)

            Case CalcIndexEnum.Contrast
                PixelValue = Value(1) / 100
            Case CalcIndexEnum.Brightness
                PixelValue = Value(1) / 100
            ' The two-array operations read ImgArray2 at the same offsets as ImgArray, hence the
            ' null and length checks.
            Case CalcIndexEnum.IpiDifference, CalcIndexEnum.DifferenceGray, CalcIndexEnum.Multiply, CalcIndexEnum.Add, CalcIndexEnum.Substract, CalcIndexEnum.Maximum, CalcIndexEnum.Minimum
                If ImgArray2 Is Nothing Then Return -5
                If ImgArray2.Length <> ImgArray.Length Then Return -6
            Case CalcIndexEnum.ExpandColor
                PixelValue = Value(2) / 100
                ' ExpandColor starts from a clone instead of a zeroed copy because ExpandThisColor
                ' spreads colour into the neighbouring pixels of that copy.
                ImgArrayCopy = ImgArray.Clone
        End Select

        'jetzt wiederholen wir das Ganze entsprechend oft
        For x As Single = 1 To indexStep
            ' Rows and columns run to Height and Width inclusive; the bound check below ends a row
            ' as soon as newIndex + bpp passes the last array index.
            For y As Integer = 0 To ImageSize.Height
                MinorIndex = y / ImageSize.Height * 100
                For x2 As Integer = 0 To ImageSize.Width
                    newIndex = (y * Stride + x2 * bpp)

                    If newIndex + bpp > lastArrayIndex Then
                        Exit For
                    End If
                    'Werte eines Pixel ermitteln
                    Rc = ImgArray(newIndex + 0)
                    Gc = ImgArray(newIndex + 1)
                    Bc = ImgArray(newIndex + 2)

                    ' Pixels farther than RadiusToCalc from the centre keep their value; with
                    ' radius 50 around (50, 50), the corner (0, 0) at about 70.7 is left alone.
                    If RadiusToCalc <= -1 OrElse Math.Sqrt((x2 - PicCenter.X) * (x2 - PicCenter.X) + (y - PicCenter.Y) * (y - PicCenter.Y)) <= RadiusToCalc Then
                        Select Case CalcIndex
                            ' Value(1) chooses a byte order: 1 turns bytes (0,1,2) into (2,0,1), 2
                            ' and 4 swap bytes 0 and 1, 3 swaps bytes 1 and 2; Rc, Gc and Bc are
                            ' simply bytes 0, 1 and 2 of the pixel.
                            Case CalcIndexEnum.ChangeColor

                                Select Case PixelValue
                                    Case 1
                                        RNew = Bc
                                        GNew = Rc
                                        BNew = Gc
                                    Case 2
                                        RNew = Gc
                                        GNew = Rc
                                        BNew = Bc
                                    Case 3
                                        RNew = Rc
                                        GNew = Bc
                                        BNew = Gc
                                    Case 4
                                        RNew = Gc
                                        GNew = Rc
                                        BNew = Bc
                                End Select
                            ' Sharp adds PixelValue times the difference to the pixel one row
                            ' above, read from the unchanged source: with 0.01, 120 over 100 gives
                            ' 120.2, stored as 120; a pixel whose offset is not beyond Stride
                            ' compares with itself and stays.
                            Case CalcIndexEnum.Sharp

                                If newIndex - Stride > 0 Then
                                    RNew = ImgArray(newIndex - Stride + 0)
                                    GNew = ImgArray(newIndex - Stride + 1)
                                    BNew = ImgArray(newIndex - Stride + 2)
                                Else
                                    RNew = ImgArray(newIndex + 0)
                                    GNew = ImgArray(newIndex + 1)
                                    BNew = ImgArray(newIndex + 2)
                                End If
                                RNew = Rc + ((Rc - RNew) * PixelValue)
                                GNew = Gc + ((Gc - GNew) * PixelValue)
                                BNew = Bc + ((Bc - BNew) * PixelValue)

                            ' Sharp2 mixes half the pixel Value(1) columns to the left with the
                            ' pixel Value(1) image widths back, then subtracts PixelValue times
                            ' that mix from the pixel boosted by 1.5 times PixelValue; flat areas
                            ' stay put, e.g. all 100 with factor 1 gives 100 + 150 - 150 = 100.
                            Case CalcIndexEnum.Sharp2

                                If newIndex - ((bpp * Value(1))) > 0 Then
                                    RNew = ImgArray(newIndex - ((bpp * Value(1))) + 0)
                                    GNew = ImgArray(newIndex - ((bpp * Value(1))) + 1)
                                    BNew = ImgArray(newIndex - ((bpp * Value(1))) + 2)
                                Else
                                    RNew = ImgArray(newIndex + 0)
                                    GNew = ImgArray(newIndex + 1)
                                    BNew = ImgArray(newIndex + 2)
                                End If

                                'Kopiere Daten von B3 (- 10 Pixelzeilen nur einbearbeiten)
                                If newIndex - ((bpp * (ImageSize.Width * Value(1)))) > 0 Then
                                    RNew = 0.5 * RNew + 1 * ImgArray(newIndex - ((bpp * (ImageSize.Width * Value(1)))) + 0)
                                    GNew = 0.5 * GNew + 1 * ImgArray(newIndex - ((bpp * (ImageSize.Width * Value(1)))) + 1)
                                    BNew = 0.5 * BNew + 1 * ImgArray(newIndex - ((bpp * (ImageSize.Width * Value(1)))) + 2)
                                Else
                                    RNew = 0.5 * RNew + 1 * ImgArray(newIndex + 0)
                                    GNew = 0.5 * GNew + 1 * ImgArray(newIndex + 1)
                                    BNew = 0.5 * BNew + 1 * ImgArray(newIndex + 2)
                                End If

                                wr = Rc + PixelValue * (Rc * 1.5)
                                wg = Gc + PixelValue * (Gc * 1.5)
                                wb = Bc + PixelValue * (Bc * 1.5)

                                RNew = wr - PixelValue * RNew
                                GNew = wg - PixelValue * GNew
                                BNew = wb - PixelValue * BNew

                            ' BlurInternal is a one-sided recursive filter: each output mixes the
                            ' pixel with the already written output to its left (Value(1)=0) or
                            ' above (Value(1)=1), so with factor 0.5 a jump from 0 to 200 becomes
                            ' 100, 150, 175 along the row. Pixels whose row offset is not beyond
                            ' bpp, and for the vertical pass those not beyond the first Stride
                            ' bytes, are copied unchanged.
                            Case CalcIndexEnum.BlurInternal

                                If Value(1) = 0 Then
                                    If newIndex Mod Stride > bpp Then
                                        wr = ImgArrayCopy(newIndex - bpp + 0)
                                        RNew = (1 - PixelValue) * Rc + PixelValue * wr
                                        wg = ImgArrayCopy(newIndex - bpp + 1)
                                        GNew = (1 - PixelValue) * Gc + PixelValue * wg
                                        wb = ImgArrayCopy(newIndex - bpp + 2)
                                        BNew = (1 - PixelValue) * Bc + PixelValue * wb
                                    Else
                                        RNew = Rc
                                        GNew = Gc
                                        BNew = Bc
                                    End If
                                End If
                                If Value(1) = 1 Then
                                    If newIndex > Stride AndAlso newIndex Mod Stride > bpp Then
                                        wr = ImgArrayCopy(newIndex - Stride + 0)
                                        RNew = (1 - PixelValue) * Rc + PixelValue * wr
                                        wg = ImgArrayCopy(newIndex - Stride + 1)
                                        GNew = (1 - PixelValue) * Gc + PixelValue * wg
                                        wb = ImgArrayCopy(newIndex - Stride + 2)
                                        BNew = (1 - PixelValue) * Bc + PixelValue * wb
                                    Else
                                        RNew = Rc
                                        GNew = Gc
                                        BNew = Bc
                                    End If
                                End If

                            ' Gray averages the channels flagged with 1 in Value(1), Value(2) and
                            ' Value(3), which read bytes 2, 1 and 0; bytes 30, 60, 90 with all
                            ' flags give 60, and with no flag set the pixel becomes 0. PixelValue
                            ' is reused here as the channel count.
                            Case CalcIndexEnum.Gray

                                PixelValue = 0
                                wr = 0

                                If Value(1) = 1 Then
                                    wr = wr + Bc
                                    PixelValue = PixelValue + 1
                                End If
                                If Value(2) = 1 Then
                                    wr = wr + Gc
                                    PixelValue = PixelValue + 1
                                End If
                                If Value(3) = 1 Then
                                    wr = wr + Rc
                                    PixelValue = PixelValue + 1
                                End If

                                If PixelValue > 0 Then wr = wr / PixelValue

                                RNew = wr
                                GNew = wr
                                BNew = wr

                            Case CalcIndexEnum.IpiRows

                                rndValue = ActualRowFaktor * Stride + x2 * bpp
                                RNew = ImgArray(rndValue + 0)
                                GNew = ImgArray(rndValue + 1)
                                BNew = ImgArray(rndValue + 2)


                            ' Above 1 the channels move away from 128, below 1 toward it: a factor
                            ' of 0.5 turns 200 into 164.
                            Case CalcIndexEnum.Contrast
                                If PixelValue > 1 Then
                                    RNew = Rc + ((Rc - 128) * (PixelValue - 1))
                                    GNew = Gc + ((Gc - 128) * (PixelValue - 1))
                                    BNew = Bc + ((Bc - 128) * (PixelValue - 1))
                                Else
                                    RNew = Rc - ((Rc - 128) * (1 - PixelValue))
                                    GNew = Gc - ((Gc - 128) * (1 - PixelValue))
                                    BNew = Bc - ((Bc - 128) * (1 - PixelValue))
                                End If
                            ' Brightness scales every channel, so 120 (a factor of 1.2) turns 200
                            ' into 240; ByteTrim caps larger results at 255 when storing.
                            Case CalcIndexEnum.Brightness
                                RNew = Rc * PixelValue
                                GNew = Gc * PixelValue
                                BNew = Bc * PixelValue
                            Case CalcIndexEnum.DifferenceGray
                                Dim rv2 As Integer = ImgArray2(newIndex + 0)
                                Dim gv2 As Integer = ImgArray2(newIndex + 1)
                                Dim bv2 As Integer = ImgArray2(newIndex + 2)

                                RNew = (128 - Rc * 0.5 + rv2 * 0.5)
                                GNew = (128 - Gc * 0.5 + gv2 * 0.5)
                                BNew = (128 - Bc * 0.5 + bv2 * 0.5)

                                ' Value(1) of 1, 2 or 3 replaces byte 0, 1 or 2 by the mean of the
                                ' three; a Value(2) other than 100 changes saturation through
                                ' FarbSaettigung, where 0 gives plain gray.
                                If Value(1) = 1 Then RNew = (GNew + BNew + RNew) / 3
                                If Value(1) = 2 Then GNew = (RNew + BNew + GNew) / 3
                                If Value(1) = 3 Then BNew = (RNew + GNew + BNew) / 3
                                If Value(2) <> 100 Then
                                    FarbSaettigung(Value(2) / 100, RNew, GNew, BNew)
                                End If
                            ' Same difference formula as DifferenceGray, then byte 1 becomes the
                            ' mean of the three and Value(2)=1 sets byte 2 to 0.
                            Case CalcIndexEnum.IpiDifference

                                Dim rv2 As Integer = ImgArray2(newIndex + 0)
                                Dim gv2 As Integer = ImgArray2(newIndex + 1)
                                Dim bv2 As Integer = ImgArray2(newIndex + 2)

                                RNew = (128 - Rc * 0.5 + rv2 * 0.5)
                                GNew = (128 - Gc * 0.5 + gv2 * 0.5)
                                BNew = (128 - Bc * 0.5 + bv2 * 0.5)
                                GNew = (RNew + GNew + BNew) / 3
                                If Value(2) = 1 Then BNew = 0
                            ' Value(1) is an Integer, so three cases occur: above 1 takes the
                            ' second array, 1 keeps the first because rv2 is weighted 0, and 0 or
                            ' less keeps the first as well.
                            Case CalcIndexEnum.Multiply
                                Dim rv2 As Integer = ImgArray2(newIndex + 0)
                                Dim gv2 As Integer = ImgArray2(newIndex + 1)
                                Dim bv2 As Integer = ImgArray2(newIndex + 2)

                                If Value(1) > 1 Then
                                    RNew = rv2
                                    GNew = gv2
                                    BNew = bv2
                                ElseIf Value(1) > 0 Then
                                    RNew = Rc * Value(1) + rv2 * (1 - Value(1))
                                    GNew = Gc * Value(1) + gv2 * (1 - Value(1))
                                    BNew = Bc * Value(1) + bv2 * (1 - Value(1))
                                Else
                                    RNew = Rc
                                    GNew = Gc
                                    BNew = Bc
                                End If
                            ' Add and Substract scale the second array by Value(1)/100: with 50, a
                            ' source of 100 and a second value of 200 give 200 for Add and 0 for
                            ' Substract.
                            Case CalcIndexEnum.Add

                                Dim rv2 As Integer = ImgArray2(newIndex + 0)
                                Dim gv2 As Integer = ImgArray2(newIndex + 1)
                                Dim bv2 As Integer = ImgArray2(newIndex + 2)

                                RNew = (Rc + (rv2 * PixelValue))
                                GNew = (Gc + (gv2 * PixelValue))
                                BNew = (Bc + (bv2 * PixelValue))
                            Case CalcIndexEnum.Substract

                                Dim rv2 As Integer = ImgArray2(newIndex + 0)
                                Dim gv2 As Integer = ImgArray2(newIndex + 1)
                                Dim bv2 As Integer = ImgArray2(newIndex + 2)

                                RNew = (Rc - (rv2 * PixelValue))
                                GNew = (Gc - (gv2 * PixelValue))
                                BNew = (Bc - (bv2 * PixelValue))
                            ' Maximum and Minimum compare per channel, not per pixel, so one
                            ' result can mix channels from both arrays.
                            Case CalcIndexEnum.Maximum

                                Dim rv2 As Integer = ImgArray2(newIndex + 0)
                                Dim gv2 As Integer = ImgArray2(newIndex + 1)
                                Dim bv2 As Integer = ImgArray2(newIndex + 2)

                                If Rc < rv2 Then
                                    RNew = rv2
                                Else
                                    RNew = Rc
                                End If
                                If Gc < gv2 Then
                                    GNew = gv2
                                Else
                                    GNew = Gc
                                End If
                                If Bc < bv2 Then
                                    BNew = bv2
                                Else
                                    BNew = Bc
                                End If

                            Case CalcIndexEnum.Minimum
                                Dim rv2 As Integer = ImgArray2(newIndex + 0)
                                Dim gv2 As Integer = ImgArray2(newIndex + 1)
                                Dim bv2 As Integer = ImgArray2(newIndex + 2)

                                If Rc > rv2 Then
                                    RNew = rv2
                                Else
                                    RNew = Rc
                                End If
                                If Gc > gv2 Then
                                    GNew = gv2
                                Else
                                    GNew = Gc
                                End If
                                If Bc > bv2 Then
                                    BNew = bv2
                                Else
                                    BNew = Bc
                                End If

                            ' Value(1) is the tolerance, Value(2..4) the target and Value(5..7)
                            ' the replacement. A channel outside the tolerance counts as
                            ' difference 255; the mean difference over 255 is the weight kept of
                            ' the original. Target 100,100,100 with tolerance 10: pixel 104,98,100
                            ' has mean 2 and becomes almost the replacement, while 150,100,100 has
                            ' mean 85 and keeps a third of itself.
                            Case CalcIndexEnum.ReplaceColor
                                Dim DifferenceRed As Integer = 255
                                Dim DifferenceGreen As Integer = 255
                                Dim DifferenceBlue As Integer = 255
                                If Rc >= Value(2) - Value(1) And Rc <= Value(2) + Value(1) Then
                                    DifferenceRed = Math.Abs(Rc - Value(2))
                                End If
                                If Gc >= Value(3) - Value(1) And Gc <= Value(3) + Value(1) Then
                                    DifferenceGreen = Math.Abs(Gc - Value(3))
                                End If
                                If Bc >= Value(4) - Value(1) And Bc <= Value(4) + Value(1) Then
                                    DifferenceBlue = Math.Abs(Bc - Value(4))
                                End If
                                PixelValue = (DifferenceRed + DifferenceGreen + DifferenceBlue) / 3
                                PixelValue = PixelValue / 255

                                RNew = (1 - PixelValue) * Value(5) + PixelValue * Rc
                                GNew = (1 - PixelValue) * Value(6) + PixelValue * Gc
                                BNew = (1 - PixelValue) * Value(7) + PixelValue * Bc
                            ' ExpandThisColor writes into ImgArrayCopy around the pixel, so pixels
                            ' later in the scan start from colour already spread by earlier ones;
                            ' the pixel's own bytes are read back afterwards. Value(1) is the
                            ' tolerance, Value(5..7) the target, PixelValue the distance,
                            ' Value(3)=1 inverts the selection and Value(2)=1 reverses the
                            ' weights.
                            Case CalcIndexEnum.ExpandColor
                                ExpandThisColor(ImgArrayCopy, newIndex + 0, Value(5), Value(6), Value(7), Value(1), PixelValue, bpp, Stride, Value(3) = 1, Value(2) = 1)
                                RNew = ImgArrayCopy(newIndex + 0)
                                GNew = ImgArrayCopy(newIndex + 1)
                                BNew = ImgArrayCopy(newIndex + 2)

                            ' NoiseReduction reads the unchanged source array, one channel byte at
                            ' a time, with Value(1) as the distance and Value(2) as the tolerance.
                            Case CalcIndexEnum.NoiseReduction
                                RNew = NoiseReduction(ImgArray, newIndex + 0, Value(1), Value(2), bpp, Stride)
                                GNew = NoiseReduction(ImgArray, newIndex + 1, Value(1), Value(2), bpp, Stride)
                                BNew = NoiseReduction(ImgArray, newIndex + 2, Value(1), Value(2), bpp, Stride)
                        End Select
                    Else
                        RNew = Rc
                        GNew = Gc
                        BNew = Bc
                    End If
                    ' Results are clamped to 0..255 for storage, while the minimum and maximum
                    ' below use the unclamped values.
                    ImgArrayCopy(newIndex + 0) = ByteTrim(RNew)
                    ImgArrayCopy(newIndex + 1) = ByteTrim(GNew)
                    ImgArrayCopy(newIndex + 2) = ByteTrim(BNew)
                    If MinArrayValue = -1 OrElse MinArrayValue > RNew Then
                        MinArrayValue = RNew
                    End If
                    If MinArrayValue = -1 OrElse MinArrayValue > GNew Then
                        MinArrayValue = GNew
                    End If
                    If MinArrayValue = -1 OrElse MinArrayValue > BNew Then
                        MinArrayValue = BNew
                    End If

                    If MaxArrayValue = -1 OrElse MaxArrayValue < RNew Then
                        MaxArrayValue = RNew
                    End If
                    If MaxArrayValue = -1 OrElse MaxArrayValue < GNew Then
                        MaxArrayValue = GNew
                    End If
                    If MaxArrayValue = -1 OrElse MaxArrayValue < BNew Then
                        MaxArrayValue = BNew
                    End If
                    ' A cancel ends the row and then the loops above; the partly written copy
                    ' still replaces ImgArray below.
                    If m_CancelOperation Then
                        Exit For
                    End If
                Next

                If (newIndex > lastArrayIndex) Then

                    Exit For
                End If

                'bei jeder Zeile wird der ZeilenRndValue zurückgesetzt
                Select Case CalcIndex
                    Case CalcIndexEnum.IpiRows

                        FactorBuffer += 1
                        If FactorBuffer >= Value(1) / 1000 Then FactorBuffer = FactorBuffer - (Value(1) / 1000) : ActualRowFaktor = y
                End Select

                If m_CancelOperation Then
                    Exit For
                End If
                'und wenn alle Pixel durch sind erst dann,ansonsten nicht
            Next
            ' The caller's array variable is replaced through ByRef by the new array rather than
            ' overwritten in place.
            ImgArray = ImgArrayCopy
            If m_CancelOperation Then
                Exit For
            End If
        Next

        ' On return Value(0) and Value(1) hold the minimum and maximum, a one-element array being
        ' grown to two; the function then falls off its end and returns 0.
        If Value.Length < 2 Then ReDim Preserve Value(1)
        Value(0) = MinArrayValue
        Value(1) = MaxArrayValue
    End Function

    ''' <summary>
    ''' Erstellt 
    ''' </summary>
    ''' <param name="ImgArray"></param>
    ''' <param name="ImgSize"></param>
    ''' <param name="PixFormat"></param>
    ''' <param name="BlurSize"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function BackGroundBlur(ByRef ImgArray() As Byte, ByVal ImgSize As Size, ByVal PixFormat As PixelFormat, ByVal BlurSize As Integer) As Integer
        Dim GrayValue, Index As Integer
        Dim bpp As Integer
        Dim BlurResult As Integer
        Dim BlurOptions(2) As Integer
        ' The blur works on a clone, so only the inversion below changes ImgArray; the blurred
        ' picture just decides which pixels flip.
        Dim BlurredArray() As Byte = ImgArray.Clone

        BlurOptions(0) = CalcIndexEnum.BlurInternal
        BlurOptions(1) = 2
        BlurOptions(2) = BlurSize
        ' BlurOptions holds BlurInternal, soft mode and the strength, the same layout Blur expects.
        BlurResult = Blur(BlurredArray, Nothing, ImgSize, PixFormat, BlurOptions)
        ' On one named machine the blurred array is also saved to disk as a bitmap; ImgArray is
        ' not affected by this.
        If My.Computer.Name = "DEVLAPTOP.example" Then
            Dim bmDBGSrc As Bitmap = ArrayToBitmapData(BlurredArray, ImgSize, PixFormat)
            bmDBGSrc.Save("C:\blurtest.bmp", System.Drawing.Imaging.ImageFormat.Bmp)
        End If
        ' bpp is 3 for 24 bpp, 4 for Format32bppRgb and 3 for every other format.
        Select Case PixFormat
            Case PixelFormat.Format24bppRgb
                bpp = 3
            Case PixelFormat.Format32bppRgb
                bpp = 4
            Case Else
                bpp = 3
        End Select
        ' A pixel is inverted when the mean of its blurred channels is below 128: blurred 100,
        ' 110, 120 (mean 110) turns 30, 200, 90 into 225, 55, 165. The loop stops one pixel before
        ' the end of the array.
        For Index = 0 To ImgArray.Length - 1 - bpp Step bpp
            GrayValue = (CInt(BlurredArray(Index + 0)) + BlurredArray(Index + 1) + BlurredArray(Index + 2)) / 3
            If GrayValue < 128 Then
                ImgArray(Index + 0) = 255 - ImgArray(Index + 0)
                ImgArray(Index + 1) = 255 - ImgArray(Index + 1)
                ImgArray(Index + 2) = 255 - ImgArray(Index + 2)
            End If
            If CancelOperation Then Exit For
        Next
        Return BlurResult
    End Function

    ''' <summary>
    ''' Moves each channel toward (Factor below 1) or away from (above 1) the mean of the three: 0.5
    ''' turns 200, 100, 0 into 150, 100, 50, and 0 gives plain gray. Factor 1 returns at once.
    ''' </summary>
    Private Sub FarbSaettigung(ByVal Factor As Single, ByRef Red As Integer, ByRef Green As Integer, ByRef Blue As Integer)
        If Factor = 1 Then Exit Sub
        Dim GrayValue As Integer = (Red + Green + Blue) / 3
        Red = Factor * Red + (1 - Factor) * GrayValue
        Green = Factor * Green + (1 - Factor) * GrayValue
        Blue = Factor * Blue + (1 - Factor) * GrayValue
    End Sub


    ''' <summary>
    ''' Eine Farbrauschreduzierung
    ''' </summary>
    ''' <param name="Arr">Quellarray</param>
    ''' <param name="Index">Quellpixel</param>
    ''' <param name="StepSize">1 bis 10, Blur Intensität</param>
    ''' <param name="ColorTollerance">1 bis 10, die Toleranz in einem Messbereich</param>
    ''' <param name="bpp">Bytes per Pixel</param>
    ''' <param name="Stride">Scanline</param>
    ''' <returns>den wahrscheinlichsten Farbwert</returns>
    ''' <remarks>Das Ergebnis des Stepsize ist fest: Stepsize * 2 * 3</remarks>
    Private Function NoiseReduction(ByVal Arr() As Byte, ByVal Index As Integer, ByVal StepSize As Byte, ByVal ColorTollerance As Byte, ByVal bpp As Integer, ByVal Stride As Integer) As Byte
        ' Returns the most common neighbour value of one byte: it walks outward in four
        ' directions, counts each neighbour's byte, quantised down to a multiple of
        ' ColorTollerance, in the shared dictionary, and picks the key with the highest count.
        Dim returnValue As Byte
        Dim newColorValue As Byte
        Dim StepsLeft As Single
        ' A tolerance of 0 becomes 1, which keeps the values unquantised.
        If ColorTollerance <= 0 Then ColorTollerance = 1
        Dim indexleft As Integer = Index
        Dim indexright As Integer = Index
        Dim indextop As Integer = Index
        Dim indexbottom As Integer = Index
        StepsLeft = StepSize
        ' The dictionary is a field reused by every call, so it is cleared first; its contents
        ' belong to the latest call only.
        NoiseReductionDictionary.Clear()
        ' The pixel's own byte is the fallback when no neighbour is counted.
        returnValue = Arr(Index)

        Do
            If CancelOperation Then Exit Do
            ' Left and right steps move by bpp and do not stop at row edges; top and bottom steps
            ' move by Stride, so each ring samples the same channel in four directions.
            indexleft -= bpp ' nach links
            indexright += bpp
            indextop -= Stride
            indexbottom += Stride

            'Linker Pixel
            If indexleft >= 0 Then
                ' Fix truncates: with tolerance 5, 123 / 5 = 24.6 becomes 24, so the key is 120.
                newColorValue = Fix(Arr(indexleft) / ColorTollerance) * ColorTollerance
                If NoiseReductionDictionary.ContainsKey(newColorValue) Then
                    NoiseReductionDictionary(newColorValue) += 1
                Else
                    NoiseReductionDictionary.Add(newColorValue, 1)
                End If
            End If

            'rechter Pixel
            If indexright < Arr.Length Then
                newColorValue = Fix(Arr(indexright) / ColorTollerance) * ColorTollerance
                If NoiseReductionDictionary.ContainsKey(newColorValue) Then
                    NoiseReductionDictionary(newColorValue) += 1
                Else
                    NoiseReductionDictionary.Add(newColorValue, 1)
                End If
            End If

            'oberer Pixel
            If indextop >= 0 Then
                newColorValue = Fix(Arr(indextop) / ColorTollerance) * ColorTollerance
                If NoiseReductionDictionary.ContainsKey(newColorValue) Then
                    NoiseReductionDictionary(newColorValue) += 1
                Else
                    NoiseReductionDictionary.Add(newColorValue, 1)
                End If
            End If

            'unterer Pixel
            If indexbottom < Arr.Length Then
                newColorValue = Fix(Arr(indexbottom) / ColorTollerance) * ColorTollerance
                If NoiseReductionDictionary.ContainsKey(newColorValue) Then
                    NoiseReductionDictionary(newColorValue) += 1
                Else
                    NoiseReductionDictionary.Add(newColorValue, 1)
                End If
            End If


            ' StepsLeft starts at StepSize and the loop exits once it drops below 0, so StepSize 2
            ' visits distances 1, 2 and 3, up to 12 samples.
            StepsLeft -= 1
            If StepsLeft < 0 Then Exit Do
        Loop
        Dim mCount As Integer = -1
        For Each colorKey As Byte In NoiseReductionDictionary.Keys
            If CancelOperation Then Exit For
            ' Only a strictly larger count replaces the choice, so on a tie the key enumerated
            ' first wins.
            If mCount = -1 OrElse NoiseReductionDictionary(colorKey) > mCount Then
                returnValue = colorKey : mCount = NoiseReductionDictionary(colorKey)
            End If
            StepsLeft -= 1
        Next
        Return returnValue
    End Function
    ''' <summary>
    ''' Dreht ein Bitmap um einen wählbaren Winkel
    ''' </summary>
    ''' <param name="bmSrc">das Bitmap, das in dem sich bewegt</param>
    ''' <param name="Angle">der Winkel, angeben in 360 Grad</param>
    ''' <param name="BackGroundBrush"></param>
    ''' <param name="QuickMode"></param>
    ''' <returns>Das nach Links gedrehte Bild</returns>
    ''' <remarks>rechten Rand herausschneiden</remarks>
    Public Function DoRotate(ByVal bmSrc As Bitmap, ByVal Angle As Single, ByVal BackGroundBrush As TextureBrush, ByVal QuickMode As Boolean) As Bitmap
        ' A pending cancel returns the very same bitmap object, which CalcIpi compares by
        ' reference before disposing anything.
        If m_CancelOperation Then Return bmSrc
        ' The angle is brought into 0..360 first, so -45 becomes 315.
        Angle = MyTrimAngle(Angle)
        Dim bmTrg As Bitmap
        Dim rec1, rec2 As Rectangle
        Dim m As New Drawing2D.Matrix()

        Dim newWidth, newHeight As Single

        rec1 = New Rectangle(0, 0, bmSrc.Width, bmSrc.Height)

        'Alle zu transformierenden Bilder sind wahrscheinlich quadratisch, die Werte für width = height
        'der Winkelwert in Grad
        Dim degreesToRadians As Double
        degreesToRadians = Math.PI / 180.0#
        'Die Zielgröße
        newWidth = Math.Abs((rec1.Height * Math.Sin(Angle * degreesToRadians))) + Math.Abs((rec1.Width * Math.Cos(Angle * degreesToRadians)))
        newHeight = Math.Abs((rec1.Height * Math.Cos(Angle * degreesToRadians))) + Math.Abs((rec1.Width * Math.Sin(Angle * degreesToRadians)))
        bmTrg = New Bitmap(Math.Abs(CInt(newWidth)), Math.Abs(CInt(newHeight)), bmSrc.PixelFormat)

        Dim rotationPoint As New PointF(bmTrg.Width / 2, bmTrg.Height / 2)
        ' The source is drawn centred in the larger target and rotated about the target's centre,
        ' so the image stays in the middle of the canvas.
        rec2 = New Rectangle((bmTrg.Width - rec1.Width) / 2, (bmTrg.Height - rec1.Height) / 2, rec1.Width, rec1.Height)
        Using g As Graphics = Graphics.FromImage(bmTrg)
            ' QuickMode trades the high-quality bicubic filter for low-quality interpolation.
            If Not QuickMode Then
                g.InterpolationMode = InterpolationMode.HighQualityBicubic
            Else
                g.InterpolationMode = InterpolationMode.Low
            End If
            If BackGroundBrush IsNot Nothing Then
                g.FillRectangle(BackGroundBrush, New Rectangle(0, 0, bmTrg.Width, bmTrg.Height))
            Else
                ' Corners not covered by the rotated image are filled with the brush or, without
                ' one, with mid-gray 128.
                g.Clear(Color.FromArgb(128, 128, 128))
            End If
            'Die Werte für den Mittelpunkt sind wahrscheinlich auch die neuen Zielkoordinaten
            'X und Y für den linken oberen Punkt, auch wenn die Arieten nur 90 Grad, 180 Grad.. sind
            m.RotateAt(Angle, rotationPoint)
            g.Transform = m
            g.DrawImage(bmSrc, rec2, rec1, System.Drawing.GraphicsUnit.Pixel)
        End Using

        Return bmTrg
    End Function
    ''' <summary>
    ''' Adds or subtracts whole turns until the angle lies in 0..360: 725 gives 5 and -90 gives 270,
    ''' while exactly 360 stays 360.
    ''' </summary>
    Private Function MyTrimAngle(ByVal Angle As Single) As Single
        While (Angle > 360)
            Angle = Angle - 360
        End While
        While (Angle < 0)
            Angle = Angle + 360
        End While
        Return Angle
    End Function

    ''' <summary>
    ''' Checks whether the pixel's three bytes all lie within Tollerance of the target colour, flips
    ''' that result when InvertColorSelection is set, and for a selected pixel blends its colour
    ''' into the pixels left, right, above and below at growing distances with a falling weight.
    ''' Returns whether the pixel was selected.
    ''' </summary>
    Private Function ExpandThisColor(ByRef Arr() As Byte, ByVal Index As Integer, ByVal ColToChange_Red As Byte, ByVal ColToChange_Green As Byte, _
                                     ByVal ColToChange_Blue As Byte, _
                                 ByVal Tollerance As Integer, ByVal ExpandSize As Single, _
                                 ByVal bpp As Integer, ByVal Stride As Integer, ByVal InvertColorSelection As Boolean, ByVal InvertFunction As Boolean) As Boolean
        Dim SelectCorrectColor, RedInRange, GreenInRange, BlueInRange As Boolean
        Dim Mred As Byte = Arr(Index + 0)
        Dim MGreen As Byte = Arr(Index + 1)
        Dim Mblue As Byte = Arr(Index + 2)

        'kontrolle, ob  und wenn ja, welcher Farbton getroffen wird
        If Mred >= ColToChange_Red - Tollerance And Mred <= ColToChange_Red + Tollerance Then RedInRange = True
        If MGreen >= ColToChange_Green - Tollerance And MGreen <= ColToChange_Green + Tollerance Then GreenInRange = True
        If Mblue >= ColToChange_Blue - Tollerance And Mblue <= ColToChange_Blue + Tollerance Then BlueInRange = True

        'Wenn alle erfüllt sind, dann Pixel kopieren und isolieren
        If RedInRange And GreenInRange And BlueInRange Then SelectCorrectColor = True

        'gilt für alle
        If InvertColorSelection Then SelectCorrectColor = Not SelectCorrectColor

        'die schon bmTrg..
        If SelectCorrectColor Then
            Dim expandSizeValue As Single = ExpandSize

            ' lastValue ends the walk after about ExpandSize steps; with weight expandSizeValue /
            ' (ExpandSize + 1), ExpandSize 2 gives 2/3, then 1/3, then 0 before stopping, and 0.5
            ' gives a single step with weight 1/3.
            Dim lastValue As Integer = Index - (ExpandSize * bpp)
            Dim indexleft As Integer = Index
            Dim indexright As Integer = Index
            Dim indextop As Integer = Index
            Dim indexbottom As Integer = Index
            Dim farbFactorValue As Single
            Do
                indexleft -= bpp ' nach links
                indexright += bpp
                indextop -= Stride
                indexbottom += Stride
                farbFactorValue = expandSizeValue / (ExpandSize + 1)
                ' InvertFunction turns the weights around, so the far rings receive the most of
                ' the colour.
                If InvertFunction Then farbFactorValue = 1 - farbFactorValue

                'manipulation
                If indexleft >= 0 Then
                    Arr(indexleft + 0) = GetFactorByte(Mred, Arr(indexleft + 0), farbFactorValue)
                    Arr(indexleft + 1) = GetFactorByte(MGreen, Arr(indexleft + 1), farbFactorValue)
                    Arr(indexleft + 2) = GetFactorByte(Mblue, Arr(indexleft + 2), farbFactorValue)
                End If

                ' The right neighbour is written only when its offset within the row is beyond bpp
                ' and a whole pixel fits in the array; the left and top neighbours only need a
                ' non-negative index.
                If indexright Mod Stride > bpp AndAlso indexright <= Arr.Length - bpp Then
                    Arr(indexright + 0) = GetFactorByte(Mred, Arr(indexright + 0), farbFactorValue)
                    Arr(indexright + 1) = GetFactorByte(MGreen, Arr(indexright + 1), farbFactorValue)
                    Arr(indexright + 2) = GetFactorByte(Mblue, Arr(indexright + 2), farbFactorValue)
                End If

                If indextop >= 0 Then
                    Arr(indextop + 0) = GetFactorByte(Mred, Arr(indextop + 0), farbFactorValue)
                    Arr(indextop + 1) = GetFactorByte(MGreen, Arr(indextop + 1), farbFactorValue)
                    Arr(indextop + 2) = GetFactorByte(Mblue, Arr(indextop + 2), farbFactorValue)
                End If

                If indexbottom <= Arr.Length - bpp Then
                    Arr(indexbottom + 0) = GetFactorByte(Mred, Arr(indexbottom + 0), farbFactorValue)
                    Arr(indexbottom + 1) = GetFactorByte(MGreen, Arr(indexbottom + 1), farbFactorValue)
                    Arr(indexbottom + 2) = GetFactorByte(Mblue, Arr(indexbottom + 2), farbFactorValue)
                End If

                If indexleft < lastValue Then
                    Exit Do
                End If
                expandSizeValue -= 1
            Loop
            Mred = Arr(Index + 0)
            MGreen = Arr(Index + 1)
            Mblue = Arr(Index + 2)

        End If
        Return SelectCorrectColor
    End Function

    ''' <summary>
    ''' Factor is the weight of Byte1: 0.25 with 200 and 100 gives 125.
    ''' </summary>
    Private Function GetFactorByte(ByVal Byte1 As Byte, ByVal Byte2 As Byte, ByVal Factor As Single) As Byte
        Dim mReturn As Integer = Byte1 * Factor + Byte2 * (1 - Factor)
        Return ByteTrim(mReturn)
    End Function
    ''' <summary>
    ''' Walks StepSize pixels or rows at a time in four directions with a falling weight and raises
    ''' each direction's running value when it is brighter than that neighbour, using the factor 1 +
    ''' difference / 100. Returns the mean of the top and bottom results.
    ''' </summary>
    Private Function SharpThisColor(ByRef Arr() As Byte, ByVal Index As Integer, ByVal BlurValue As Single, ByVal bpp As Integer, ByVal Stride As Integer, ByVal InvertFunction As Boolean, ByVal StepSize As Integer) As Byte
        Dim rndArray(3) As Byte
        Dim CalculationValue As Single
        Dim IndexOnGrayPixel As Single = BlurValue Mod 1
        Dim lastValue As Integer
        If StepSize < 1 Then StepSize = 1
        rndArray(0) = Arr(Index)
        rndArray(1) = Arr(Index)
        rndArray(2) = Arr(Index)
        rndArray(3) = Arr(Index)
        Dim BlurFaktor As Single = 1
        Dim indexLeft As Integer = Index
        Dim indexRight As Integer = Index
        Dim indexTop As Integer = Index
        Dim indexBottom As Integer = Index
        ' The walk ends once the left index has moved BlurValue pixels, so larger steps mean fewer
        ' rings: BlurValue 6 with StepSize 2 gives three rings with weights 6/7, 5/7 and 4/7.
        lastValue = Index - (BlurValue * bpp)
        Dim CalcVal As Single = BlurValue
        Do
            If CancelOperation Then Exit Do
            indexLeft -= bpp * StepSize ' nach links
            indexTop -= (Stride * StepSize)
            indexRight += bpp * StepSize
            indexBottom += Stride * StepSize

            BlurFaktor = CalcVal / (BlurValue + 1)
            If InvertFunction Then BlurFaktor = 1 - BlurFaktor
            'links
            If indexLeft >= 0 And indexLeft < Arr.Length Then
                CalculationValue = CInt(rndArray(0)) - Arr(indexLeft)
                CalculationValue /= 100
                CalculationValue += 1
                ' With a value of 150, a neighbour of 100 and BlurFaktor 0.5 the factor is 1.5,
                ' giving 75 + 112 (112.5 rounded to even) = 187.
                rndArray(0) = ByteTrim(CInt(rndArray(0) * BlurFaktor) + CInt(rndArray(0) * CalculationValue * (1 - BlurFaktor)))
            End If
            If indexRight >= 0 And indexRight < Arr.Length Then
                CalculationValue = CInt(rndArray(1)) - Arr(indexRight)
                CalculationValue /= 100
                CalculationValue += 1
                rndArray(1) = ByteTrim(CInt(rndArray(1) * BlurFaktor) + CInt(rndArray(1) * CalculationValue * (1 - BlurFaktor)))
            End If
            If indexTop >= 0 And indexTop < Arr.Length Then
                CalculationValue = CInt(rndArray(2)) - Arr(indexTop)
                CalculationValue /= 100
                CalculationValue += 1
                rndArray(2) = ByteTrim(CInt(rndArray(2) * BlurFaktor) + CInt(rndArray(2) * CalculationValue * (1 - BlurFaktor)))
            End If
            If indexBottom >= 0 And indexBottom < Arr.Length Then
                CalculationValue = CInt(rndArray(3)) - Arr(indexBottom)
                CalculationValue /= 100
                CalculationValue += 1
                rndArray(3) = ByteTrim(CInt(rndArray(3) * BlurFaktor) + CInt(rndArray(3) * CalculationValue * (1 - BlurFaktor)))
            End If
            If indexLeft <= lastValue Then Exit Do
            CalcVal -= 1
        Loop
        Dim rr As Integer
        rr = (CInt(rndArray(2)) + rndArray(3))
        rr = rr / 2

        Return CByte(rr)
    End Function
    ''' <summary>
    ''' Wie Ipi nur mit Blur, aber auch ein später Additionsverfahren
    ''' </summary>
    ''' <param name="Arr">Eingabefeld, das bearbeitet wird</param>
    ''' <param name="Index">der Startpunkt in die Array</param>
    ''' <param name="BlurValue"></param>
    ''' <param name="bpp"></param>
    ''' <param name="Stride"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function BlurThisColor(ByRef Arr() As Byte, ByVal Index As Integer, ByVal BlurValue As Single, ByVal bpp As Integer, ByVal Stride As Integer, ByVal InvertFunction As Boolean) As Byte
        ' Blends four running values, one per direction, toward the neighbours one pixel or row
        ' further out at each step with weight CalcVal / (BlurValue + 1), skipping weights of 0.05
        ' or less, and returns the mean of the four.
        Dim rndArray(3) As Byte
        Dim IndexOnGrayPixel As Single = BlurValue Mod 1
        Dim lastValue As Integer
        rndArray(0) = Arr(Index)
        rndArray(1) = Arr(Index)
        rndArray(2) = Arr(Index)
        rndArray(3) = Arr(Index)

        Dim BlurFaktor As Single = 1

        Dim indexLeft As Integer = Index

        Dim indexRight As Integer = Index

        Dim indexTop As Integer = Index

        Dim indexBottom As Integer = Index

        lastValue = Index - (BlurValue * bpp)

        Dim CalcVal As Single = BlurValue

        Do

            If CancelOperation Then Exit Do

            indexLeft -= bpp ' nach links

            indexTop -= Stride

            indexRight += bpp

            indexBottom += Stride


            ' BlurValue 3 gives weights 3/4, 2/4, 1/4 and a final 0 that is skipped; a running
            ' value of 100 among neighbours of 200 goes to 175, 188 and 191.
            BlurFaktor = CalcVal / (BlurValue + 1)

            If InvertFunction Then BlurFaktor = 1 - BlurFaktor

            'links
            If BlurFaktor > 0.05 Then

                If indexLeft >= 0 And indexLeft < Arr.Length Then
                    rndArray(0) = (rndArray(0) * (1 - BlurFaktor) + Arr(indexLeft) * BlurFaktor)
                End If

                If indexRight >= 0 And indexRight < Arr.Length Then
                    rndArray(1) = (rndArray(1) * (1 - BlurFaktor) + Arr(indexRight) * BlurFaktor)
                End If

                If indexTop >= 0 And indexTop < Arr.Length Then

                    rndArray(2) = (rndArray(2) * (1 - BlurFaktor) + Arr(indexTop) * BlurFaktor)

                End If


                If indexBottom >= 0 And indexBottom < Arr.Length Then

                    rndArray(3) = (rndArray(3) * (1 - BlurFaktor) + Arr(indexBottom) * BlurFaktor)

                End If

            End If

            If indexLeft < lastValue Then

                Exit Do

            End If

            CalcVal -= 1

        Loop

        Dim rr As Integer


        rr = CInt(rndArray(0)) + rndArray(1) + rndArray(2) + rndArray(3)

        rr = rr / 4

        Return CByte(rr)

    End Function

    ''' <summary>
    ''' wandelt Integer in Byte um
    ''' </summary>
    ''' <param name="ByteValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ByteTrim(ByVal ByteValue As Integer) As Byte
        ' Clamps to 0..255, so 300 gives 255 and -20 gives 0; callers can compute in Integer and
        ' store the result into a Byte without an overflow error.
        If ByteValue > 255 Then ByteValue = 255
        If ByteValue < 0 Then ByteValue = 0
        Return ByteValue
    End Function
End Class
