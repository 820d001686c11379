' Wraps one pattern object from a late-bound host application and drives it by building command
' strings that it passes to the application's DoCommand method. Every command that names the
' pattern reads its current Name at call time, so a rename made through Name is picked up by later
' calls. Drawing follows a fixed order: InsertSketch opens a sketch in absolute, XY-plane input;
' AddPoint sends X, Y and Z values and then ADD; EndSegment or CloseSegment finishes a stroke;
' QuitSketch accepts the sketch. WriteText turns a string into such strokes by calling AddPoint
' and EndSegment with a hard-coded polyline font.
Namespace VELTELIO.PowerMILL
Public Class Pattern
    ''' <summary>
    ''' Late-bound application object. Every method that changes anything sends its text through
    ''' this object's DoCommand, and AskParentObject hands it out unchanged.
    ''' </summary>
    Private _pmapp As Object
    ''' <summary>
    ''' Late-bound pattern object that is read only for its Name and ID members. No command is sent
    ''' through it, and AskObject returns it as is.
    ''' </summary>
    Private _Pattern As Object

    ''' <summary>
    ''' Friend, so only code in the same assembly can create a wrapper. Both references are stored
    ''' as given with no check, so a Nothing argument only fails later, when a member is first used
    ''' on it.
    ''' </summary>
    Friend Sub New(ByVal _application As Object, ByVal pattern_object As Object)
        _pmapp = _application
        _Pattern = pattern_object
    End Sub

    ''' <summary>
    ''' The getter reads the name from the pattern object on every call rather than caching it, so
    ''' it reports whatever name the host object currently holds.
    ''' </summary>
    Public Property Name() As String
        ' get ------------------------------------------------------
        Get
            Return (_Pattern.Name)
        End Get
        'set -------------------------------------------------------
        Set(ByVal Value As String)
            ' The old name is read from the pattern object while the command is built, giving for
            ' example RENAME Pattern 'Old' 'New' when Value is New. Nothing is stored locally; the
            ' getter shows the new name only once the pattern object reports it.
            _pmapp.DoCommand("RENAME Pattern '" & _Pattern.Name & "' '" & Value & "'")
        End Set
    End Property

    ''' <summary>
    ''' Passes the pattern object's ID straight through; there is no setter.
    ''' </summary>
    Public ReadOnly Property ID() As String
        ' Get only
        Get
            Return (_Pattern.ID)
        End Get
    End Property

    ''' <summary>
    ''' Builds the command from the current Name in single quotes, for example ACTIVATE PATTERN 'P1'
    ''' for a pattern named P1.
    ''' </summary>
    Public Sub Activate()
        _pmapp.DoCommand("ACTIVATE PATTERN '" & _Pattern.Name & "'")
    End Sub

    ''' <summary>
    ''' Sends the same EDIT PATTERN command ending in INSTRUMENT ON when the flag is True and
    ''' INSTRUMENT OFF when it is False. No flag is kept locally, so the setting cannot be read back
    ''' through this class.
    ''' </summary>
    Public Sub SetInstrument(ByVal IsInstrument As Boolean)
        If IsInstrument Then
            _pmapp.DoCommand("EDIT PATTERN '" & _Pattern.Name & "' INSTRUMENT ON")
        Else
            _pmapp.DoCommand("EDIT PATTERN '" & _Pattern.Name & "' INSTRUMENT OFF")
        End If
    End Sub

    ''' <summary>
    ''' Opens a sketch and then sends ABSOLUTE and XYPLANE, the same commands that IsAbsolute(True)
    ''' and IsXyplane(True) send, so the point input that follows starts in those two modes. The
    ''' point and segment methods below send bare commands with no pattern name and work inside a
    ''' sketch opened this way.
    ''' </summary>
    Public Sub InsertSketch()
        ' Unlike Activate and DeletePattern, this command carries no pattern name, so which
        ' pattern receives the sketch is left to the host application rather than taken from
        ' _Pattern.
        _pmapp.DoCommand("EDIT PATTERN ; INSERT SKETCH")
        _pmapp.DoCommand("ABSOLUTE")
        _pmapp.DoCommand("XYPLANE")
    End Sub

    ''' <summary>
    ''' Despite the Is prefix this is a Sub that sends a mode command: ABSOLUTE for True and
    ''' RELATIVE for False. No state is kept, so the current mode cannot be queried here.
    ''' </summary>
    Public Sub IsAbsolute(ByVal _IsAbsolute As Boolean)
        If _IsAbsolute Then
            _pmapp.DoCommand("ABSOLUTE")
        Else
            _pmapp.DoCommand("RELATIVE")
        End If
    End Sub

    ''' <summary>
    ''' Sends XYPLANE for True and VIEWPLANE for False; like IsAbsolute it only issues the command
    ''' and keeps no state.
    ''' </summary>
    Public Sub IsXyplane(ByVal _IsXyplane As Boolean)
        If _IsXyplane Then
            _pmapp.DoCommand("XYPLANE")
        Else
            _pmapp.DoCommand("VIEWPLANE")
        End If
    End Sub

    ''' <summary>
    ''' Reads exactly indices 0, 1 and 2 as X, Y and Z. A two-element array sends X and Y and then
    ''' throws IndexOutOfRangeException before Z and ADD go out; elements past index 2 are ignored.
    ''' </summary>
    Public Sub AddPoint(ByVal pt_coord As Double())
        ' InvariantCulture fixes the decimal separator, so 1.5 is sent as X '1.5' even where the
        ' current culture would format it as 1,5.
        _pmapp.DoCommand("X '" & pt_coord(0).ToString(Globalization.CultureInfo.InvariantCulture) & "'")
        _pmapp.DoCommand("Y '" & pt_coord(1).ToString(Globalization.CultureInfo.InvariantCulture) & "'")
        _pmapp.DoCommand("Z '" & pt_coord(2).ToString(Globalization.CultureInfo.InvariantCulture) & "'")
        ' ADD is sent only after all three coordinate commands, so the point is added with the
        ' values just set.
        _pmapp.DoCommand("ADD")
    End Sub

    ''' <summary>
    ''' Sends the same four commands as the array overload but takes the coordinates as separate
    ''' values, so no array length is involved; WriteText uses this overload for every glyph point.
    ''' </summary>
    Public Sub AddPoint(ByVal x As Double, ByVal y As Double, ByVal z As Double)
        _pmapp.DoCommand("X '" & x.ToString(Globalization.CultureInfo.InvariantCulture) & "'")
        _pmapp.DoCommand("Y '" & y.ToString(Globalization.CultureInfo.InvariantCulture) & "'")
        _pmapp.DoCommand("Z '" & z.ToString(Globalization.CultureInfo.InvariantCulture) & "'")
        _pmapp.DoCommand("ADD")
    End Sub

    ''' <summary>
    ''' Z is always sent as the literal '0.0', so a point added after AddPoint(1, 2, 5) still gets Z
    ''' 0 rather than keeping 5.
    ''' </summary>
    Public Sub AddPoint(ByVal x As Double, ByVal y As Double)
        _pmapp.DoCommand("X '" & x.ToString(Globalization.CultureInfo.InvariantCulture) & "'")
        _pmapp.DoCommand("Y '" & y.ToString(Globalization.CultureInfo.InvariantCulture) & "'")
        _pmapp.DoCommand("Z '0.0'")
        _pmapp.DoCommand("ADD")
    End Sub

    ''' <summary>
    ''' DELETE POINT carries no argument, so which point goes is decided by the host's sketch state,
    ''' not by this object.
    ''' </summary>
    Public Sub DeletePoint()
        _pmapp.DoCommand("DELETE POINT")
    End Sub

    ''' <summary>
    ''' Like DeletePoint, this names no segment; the host decides which one is removed.
    ''' </summary>
    Public Sub DeleteSegment()
        _pmapp.DoCommand("DELETE SEGMENT")
    End Sub

    ''' <summary>
    ''' Sends CLOSE. WriteText uses it in place of EndSegment only for the two small squares of the
    ''' percent sign, whose fourth point does not repeat the first.
    ''' </summary>
    Public Sub CloseSegment()
        _pmapp.DoCommand("CLOSE")
    End Sub

    ''' <summary>
    ''' Sends END. WriteText calls it after every stroke, which keeps the strokes of one glyph, and
    ''' consecutive glyphs, in separate segments.
    ''' </summary>
    Public Sub EndSegment()
        _pmapp.DoCommand("END")
    End Sub

    ''' <summary>
    ''' Sends QUIT SKETCHER ACCEPT, ending the sketch that InsertSketch opened.
    ''' </summary>
    Public Sub QuitSketch()
        _pmapp.DoCommand("QUIT SKETCHER ACCEPT")
    End Sub

    ''' <summary>
    ''' Builds the command from the current Name; both references stay in the wrapper afterwards,
    ''' and nothing here marks it as deleted.
    ''' </summary>
    Public Sub DeletePattern()
        _pmapp.DoCommand("DELETE PATTERN '" & _Pattern.Name & "'")
    End Sub

    '======================
    ' POINT EDITING CONTEXT:
    '======================
    Public Sub WriteText(ByVal pt As Double(), ByVal Height As Double, ByVal Weight As Double, ByVal TextString As String)
        ' WriteText draws TextString as single-line strokes in the open sketch. Character i gets a
        ' cell whose lower-left corner is pt moved right by i * Weight, so Weight is the
        ' horizontal pitch and Height the full glyph height, and every point keeps pt(2) as Z.
        ' Most glyphs stay within 0 to 0.667 of the cell width, leaving a gap before the next
        ' cell. pt needs at least three elements; a Nothing TextString throws on Length, and an
        ' empty string draws nothing.
        For i = 0 To TextString.Length - 1
            ' Example: with pt = (10, 5, 0), Weight = 2, Height = 4 and text "AB", the cell of B
            ' starts at x = 12, and the apex of A lands at (10 + 0.333 * 2, 5 + 1.0 * 4) =
            ' (10.666, 9).
            Dim x = pt(0) + i * Weight
            Dim y = pt(1)
            Dim z = pt(2)
            ' UCase lets lowercase letters reuse the uppercase glyphs. A character with no Case,
            ' such as a space, adds no points, yet its cell is still skipped because x depends on
            ' i rather than on how many glyphs were drawn.
            Select Case UCase(TextString(i))
                ' Each case lists polyline points in cell units, x as a fraction of Weight and y
                ' as a fraction of Height. The 1 is two strokes: the flag from (0, 0.667) to the
                ' top of the stem and down, then the base bar from 0 to 0.667.
                Case "1"
                    AddPoint(x + 0.0 * Weight, y + 0.667 * Height, z)
                    AddPoint(x + 0.3335 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.3335 * Weight, y + 0.0 * Height, z)
                    EndSegment()
                    AddPoint(x + 0.0 * Weight, y + 0.0 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.0 * Height, z)
                    EndSegment()
                Case "2"
                    AddPoint(x + 0.0 * Weight, y + 0.83 * Height, z)
                    AddPoint(x + 0.167 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.5 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.833 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.667 * Height, z)
                    AddPoint(x + 0.5 * Weight, y + 0.5 * Height, z)
                    AddPoint(x + 0.167 * Weight, y + 0.5 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 0.333 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 0.0 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.0 * Height, z)
                    EndSegment()
                ' The 3 is one continuous stroke: at mid-height it runs in to 0.333 and back out
                ' to 0.5, tracing the middle notch twice instead of starting a new segment.
                Case "3"
                    AddPoint(x + 0.0 * Weight, y + 0.833 * Height, z)
                    AddPoint(x + 0.167 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.5 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.833 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.667 * Height, z)
                    AddPoint(x + 0.5 * Weight, y + 0.5 * Height, z)
                    AddPoint(x + 0.333 * Weight, y + 0.5 * Height, z)
                    AddPoint(x + 0.5 * Weight, y + 0.5 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.333 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.167 * Height, z)
                    AddPoint(x + 0.5 * Weight, y + 0.0 * Height, z)
                    AddPoint(x + 0.167 * Weight, y + 0.0 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 0.167 * Height, z)
                    EndSegment()
                ' One stroke: from the right end of the crossbar at height 0.333 it goes left, up
                ' the diagonal to the top at x 0.5 and then straight down the stem to the
                ' baseline.
                Case "4"
                    AddPoint(x + 0.667 * Weight, y + 0.333 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 0.333 * Height, z)
                    AddPoint(x + 0.5 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.5 * Weight, y + 0.0 * Height, z)
                    EndSegment()
                Case "5"
                    AddPoint(x + 0.667 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 0.667 * Height, z)
                    AddPoint(x + 0.5 * Weight, y + 0.667 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.5 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.167 * Height, z)
                    AddPoint(x + 0.5 * Weight, y + 0.0 * Height, z)
                    AddPoint(x + 0.167 * Weight, y + 0.0 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 0.167 * Height, z)
                    EndSegment()
                Case "6"
                    AddPoint(x + 0.5 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.333 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 0.667 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 0.167 * Height, z)
                    AddPoint(x + 0.167 * Weight, y + 0.0 * Height, z)
                    AddPoint(x + 0.5 * Weight, y + 0.0 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.167 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.333 * Height, z)
                    AddPoint(x + 0.5 * Weight, y + 0.5 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 0.5 * Height, z)
                    EndSegment()
                ' The 7 is the top bar followed by one diagonal down to (0.167, 0), all in one
                ' segment.
                Case "7"
                    AddPoint(x + 0.0 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.167 * Weight, y + 0.0 * Height, z)
                    EndSegment()
                ' The 8 starts at (0.5, 0.5), traces the upper loop, crosses the waist back
                ' through (0.5, 0.5), then traces the lower loop and ends at (0.167, 0.5), so both
                ' loops are one segment.
                Case "8"
                    AddPoint(x + 0.5 * Weight, y + 0.5 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.667 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.833 * Height, z)
                    AddPoint(x + 0.5 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.167 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 0.833 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 0.667 * Height, z)
                    AddPoint(x + 0.167 * Weight, y + 0.5 * Height, z)
                    AddPoint(x + 0.5 * Weight, y + 0.5 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.333 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.167 * Height, z)
                    AddPoint(x + 0.5 * Weight, y + 0.0 * Height, z)
                    AddPoint(x + 0.167 * Weight, y + 0.0 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 0.167 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 0.333 * Height, z)
                    AddPoint(x + 0.167 * Weight, y + 0.5 * Height, z)
                    EndSegment()
                Case "9"
                    AddPoint(x + 0.667 * Weight, y + 0.5 * Height, z)
                    AddPoint(x + 0.167 * Weight, y + 0.5 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 0.667 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 0.833 * Height, z)
                    AddPoint(x + 0.167 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.5 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.833 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.333 * Height, z)
                    AddPoint(x + 0.334 * Weight, y + 0.0 * Height, z)
                    AddPoint(x + 0.167 * Weight, y + 0.0 * Height, z)
                    EndSegment()
                ' The 0 repeats its first point (0.167, 1.0) as its last, so the outline is closed
                ' by an explicit point and EndSegment rather than by CloseSegment.
                Case "0"
                    AddPoint(x + 0.167 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 0.833 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 0.167 * Height, z)
                    AddPoint(x + 0.167 * Weight, y + 0.0 * Height, z)
                    AddPoint(x + 0.5 * Weight, y + 0.0 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.167 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.833 * Height, z)
                    AddPoint(x + 0.5 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.167 * Weight, y + 1.0 * Height, z)
                    EndSegment()
                ' The period is a short vertical mark at x 0.0835 from 0.167 down to the baseline;
                ' with Height = 4 it is 0.668 long.
                Case "."
                    AddPoint(x + 0.0835 * Weight, y + 0.167 * Height, z)
                    AddPoint(x + 0.0835 * Weight, y + 0.0 * Height, z)
                    EndSegment()
                Case "-"
                    AddPoint(x + 0.0 * Weight, y + 0.5 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.5 * Height, z)
                    EndSegment()
                ' A is two strokes: the outline from the lower left up to the apex at 0.333 and
                ' down to the lower right, then a separate crossbar at height 0.333.
                Case "A"
                    AddPoint(x + 0.0 * Weight, y + 0.0 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 0.333 * Height, z)
                    AddPoint(x + 0.333 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.333 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.0 * Height, z)
                    EndSegment()
                    AddPoint(x + 0.0 * Weight, y + 0.333 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.333 * Height, z)
                    EndSegment()
                ' B goes up the stem, around the upper bowl to the stem at mid-height, back out
                ' along the same line, around the lower bowl and back to the origin, so one
                ' segment draws the whole letter.
                Case "B"
                    AddPoint(x + 0.0 * Weight, y + 0.0 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.5 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.833 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.667 * Height, z)
                    AddPoint(x + 0.5 * Weight, y + 0.5 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 0.5 * Height, z)
                    AddPoint(x + 0.5 * Weight, y + 0.5 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.333 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.167 * Height, z)
                    AddPoint(x + 0.5 * Weight, y + 0.0 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 0.0 * Height, z)
                    EndSegment()
                Case "C"
                    AddPoint(x + 0.667 * Weight, y + 0.833 * Height, z)
                    AddPoint(x + 0.5 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.167 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 0.833 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 0.167 * Height, z)
                    AddPoint(x + 0.167 * Weight, y + 0.0 * Height, z)
                    AddPoint(x + 0.5 * Weight, y + 0.0 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.167 * Height, z)
                    EndSegment()
                ' D starts at x 0.167, runs up, goes left to the corner at 0 and then right across
                ' the top, so the top edge overlaps itself between 0 and 0.167 before the bowl
                ' comes back down to (0, 0).
                Case "D"
                    AddPoint(x + 0.167 * Weight, y + 0.0 * Height, z)
                    AddPoint(x + 0.167 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.5 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.833 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.167 * Height, z)
                    AddPoint(x + 0.5 * Weight, y + 0.0 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 0.0 * Height, z)
                    EndSegment()
                Case "E"
                    AddPoint(x + 0.667 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 0.0 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.0 * Height, z)
                    EndSegment()
                    AddPoint(x + 0.0 * Weight, y + 0.5 * Height, z)
                    AddPoint(x + 0.5 * Weight, y + 0.5 * Height, z)
                    EndSegment()
                Case "F"
                    AddPoint(x + 0.667 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 0.0 * Height, z)
                    EndSegment()
                    AddPoint(x + 0.0 * Weight, y + 0.5 * Height, z)
                    AddPoint(x + 0.5 * Weight, y + 0.5 * Height, z)
                    EndSegment()
                ' G follows the C outline but carries the bottom on to 0.667, climbs to mid-height
                ' and turns in to 0.5.
                Case "G"
                    AddPoint(x + 0.667 * Weight, y + 0.833 * Height, z)
                    AddPoint(x + 0.5 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.167 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 0.833 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 0.167 * Height, z)
                    AddPoint(x + 0.167 * Weight, y + 0.0 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.0 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.5 * Height, z)
                    AddPoint(x + 0.5 * Weight, y + 0.5 * Height, z)
                    EndSegment()
                ' H is three separate segments: left stem, crossbar at 0.5, right stem.
                Case "H"
                    AddPoint(x + 0.0 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 0.0 * Height, z)
                    EndSegment()
                    AddPoint(x + 0.0 * Weight, y + 0.5 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.5 * Height, z)
                    EndSegment()
                    AddPoint(x + 0.667 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.0 * Height, z)
                    EndSegment()
                Case "I"
                    AddPoint(x + 0.167 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.5 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.3335 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.3335 * Weight, y + 0.0 * Height, z)
                    AddPoint(x + 0.167 * Weight, y + 0.0 * Height, z)
                    AddPoint(x + 0.5 * Weight, y + 0.0 * Height, z)
                    EndSegment()
                Case "J"
                    AddPoint(x + 0.667 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.167 * Height, z)
                    AddPoint(x + 0.5 * Weight, y + 0.0 * Height, z)
                    AddPoint(x + 0.167 * Weight, y + 0.0 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 0.167 * Height, z)
                    EndSegment()
                ' K is the stem as one segment, then a second stroke from the upper right in to
                ' the stem at mid-height, back out to 0.167 and down to the lower right.
                Case "K"
                    AddPoint(x + 0.0 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 0.0 * Height, z)
                    EndSegment()
                    AddPoint(x + 0.667 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.167 * Weight, y + 0.5 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 0.5 * Height, z)
                    AddPoint(x + 0.167 * Weight, y + 0.5 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.0 * Height, z)
                    EndSegment()
                Case "L"
                    AddPoint(x + 0.0 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 0.0 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.0 * Height, z)
                    EndSegment()
                ' M dips only to mid-height at (0.333, 0.5) between its two full-height sides.
                Case "M"
                    AddPoint(x + 0.0 * Weight, y + 0.0 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.333 * Weight, y + 0.5 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.0 * Height, z)
                    EndSegment()
                Case "N"
                    AddPoint(x + 0.0 * Weight, y + 0.0 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.0 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 1.0 * Height, z)
                    EndSegment()
                ' The O is a rectangle whose last point repeats the first corner (0.667, 1.0),
                ' unlike the rounded 0 and Q.
                Case "O"
                    AddPoint(x + 0.667 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 0.0 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.0 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 1.0 * Height, z)
                    EndSegment()
                Case "P"
                    AddPoint(x + 0.0 * Weight, y + 0.0 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.5 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.833 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.667 * Height, z)
                    AddPoint(x + 0.5 * Weight, y + 0.5 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 0.5 * Height, z)
                    EndSegment()
                ' Q is the rounded outline closed by repeating its first point, with the lower
                ' right cut by a diagonal from (0.333, 0) to (0.667, 0.333), then a separate tail
                ' from (0.3335, 0.3335) to (0.6665, 0).
                Case "Q"
                    AddPoint(x + 0.167 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 0.833 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 0.167 * Height, z)
                    AddPoint(x + 0.167 * Weight, y + 0.0 * Height, z)
                    AddPoint(x + 0.333 * Weight, y + 0.0 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.333 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.833 * Height, z)
                    AddPoint(x + 0.5 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.167 * Weight, y + 1.0 * Height, z)
                    EndSegment()
                    AddPoint(x + 0.3335 * Weight, y + 0.3335 * Height, z)
                    AddPoint(x + 0.6665 * Weight, y + 0.0 * Height, z)
                    EndSegment()
                ' R is the P outline extended: after reaching the stem at mid-height it steps back
                ' out to 0.167 and runs the leg to (0.6665, 0), all in one segment.
                Case "R"
                    AddPoint(x + 0.0 * Weight, y + 0.0 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.5 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.833 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.667 * Height, z)
                    AddPoint(x + 0.5 * Weight, y + 0.5 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 0.5 * Height, z)
                    AddPoint(x + 0.167 * Weight, y + 0.5 * Height, z)
                    AddPoint(x + 0.6665 * Weight, y + 0.0 * Height, z)
                    EndSegment()
                ' S is one stroke whose spine is a single straight diagonal from (0, 0.833) to
                ' (0.667, 0.167) between the two end curves.
                Case "S"
                    AddPoint(x + 0.667 * Weight, y + 0.833 * Height, z)
                    AddPoint(x + 0.5 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.167 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 0.833 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.167 * Height, z)
                    AddPoint(x + 0.5 * Weight, y + 0.0 * Height, z)
                    AddPoint(x + 0.167 * Weight, y + 0.0 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 0.167 * Height, z)
                    EndSegment()
                Case "T"
                    AddPoint(x + 0.0 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 1.0 * Height, z)
                    EndSegment()
                    AddPoint(x + 0.3335 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.3335 * Weight, y + 0.0 * Height, z)
                    EndSegment()
                Case "U"
                    AddPoint(x + 0.0 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 0.167 * Height, z)
                    AddPoint(x + 0.167 * Weight, y + 0.0 * Height, z)
                    AddPoint(x + 0.5 * Weight, y + 0.0 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.167 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 1.0 * Height, z)
                    EndSegment()
                Case "V"
                    AddPoint(x + 0.0 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.333 * Weight, y + 0.0 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 1.0 * Height, z)
                    EndSegment()
                ' The middle peak of W rises only to mid-height, at (0.333, 0.5).
                Case "W"
                    AddPoint(x + 0.0 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.1665 * Weight, y + 0.0 * Height, z)
                    AddPoint(x + 0.333 * Weight, y + 0.5 * Height, z)
                    AddPoint(x + 0.4995 * Weight, y + 0.0 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 1.0 * Height, z)
                    EndSegment()
                Case "X"
                    AddPoint(x + 0.667 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 0.0 * Height, z)
                    EndSegment()
                    AddPoint(x + 0.0 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.0 * Height, z)
                    EndSegment()
                ' The two arms of Y meet at (0.333, 0.5); the second stroke repeats that point and
                ' continues down as the stem.
                Case "Y"
                    AddPoint(x + 0.0 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.333 * Weight, y + 0.5 * Height, z)
                    EndSegment()
                    AddPoint(x + 0.667 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.333 * Weight, y + 0.5 * Height, z)
                    AddPoint(x + 0.333 * Weight, y + 0.0 * Height, z)
                    EndSegment()
                Case "Z"
                    AddPoint(x + 0.0 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 0.0 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.0 * Height, z)
                    EndSegment()
                ' The bar runs from the top down to 0.333 and the dot from 0.167 to the baseline,
                ' leaving a gap between 0.333 and 0.167.
                Case "!"
                    AddPoint(x + 0.3335 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.3335 * Weight, y + 0.333 * Height, z)
                    EndSegment()
                    AddPoint(x + 0.3335 * Weight, y + 0.167 * Height, z)
                    AddPoint(x + 0.3335 * Weight, y + 0.0 * Height, z)
                    EndSegment()
                ' One segment: it starts at the inner loop around (0.333, 0.5), leaves it at (0.5,
                ' 0.3335), swings counter-clockwise around the outer ring from the right side over
                ' the top, and ends at the bottom right (0.667, 0).
                Case "@"
                    AddPoint(x + 0.5 * Weight, y + 0.4995 * Height, z)
                    AddPoint(x + 0.333 * Weight, y + 0.3325 * Height, z)
                    AddPoint(x + 0.166 * Weight, y + 0.3325 * Height, z)
                    AddPoint(x + 0.166 * Weight, y + 0.4995 * Height, z)
                    AddPoint(x + 0.333 * Weight, y + 0.6665 * Height, z)
                    AddPoint(x + 0.5 * Weight, y + 0.6665 * Height, z)
                    AddPoint(x + 0.5 * Weight, y + 0.3335 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.5005 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.833 * Height, z)
                    AddPoint(x + 0.5 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.167 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 0.833 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 0.167 * Height, z)
                    AddPoint(x + 0.167 * Weight, y + 0.0 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.0 * Height, z)
                    EndSegment()
                ' Four separate segments: horizontals at 0.667 and 0.333 across the full 0 to
                ' 0.667 width, and full-height verticals at 0.167 and 0.5.
                Case "#"
                    AddPoint(x + 0.0 * Weight, y + 0.667 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.667 * Height, z)
                    EndSegment()
                    AddPoint(x + 0.0 * Weight, y + 0.333 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.333 * Height, z)
                    EndSegment()
                    AddPoint(x + 0.167 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.167 * Weight, y + 0.0 * Height, z)
                    EndSegment()
                    AddPoint(x + 0.5 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.5 * Weight, y + 0.0 * Height, z)
                    EndSegment()
                ' The S-shaped curve spans heights 0.833 to 0.167; the separate vertical bar at
                ' 0.333 spans the full height, so it sticks out above and below the curve.
                Case "$"
                    AddPoint(x + 0.666 * Weight, y + 0.833 * Height, z)
                    AddPoint(x + 0.1665 * Weight, y + 0.833 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 0.667 * Height, z)
                    AddPoint(x + 0.1665 * Weight, y + 0.5 * Height, z)
                    AddPoint(x + 0.4995 * Weight, y + 0.5 * Height, z)
                    AddPoint(x + 0.6665 * Weight, y + 0.333 * Height, z)
                    AddPoint(x + 0.4995 * Weight, y + 0.167 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 0.167 * Height, z)
                    EndSegment()
                    AddPoint(x + 0.333 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.333 * Weight, y + 0.0 * Height, z)
                    EndSegment()
                ' Two 0.167-wide squares, one at the top left and one at the bottom right, each
                ' finished with CloseSegment, then a slash from the upper right to the lower left
                ' finished with EndSegment.
                Case "%"
                    AddPoint(x + 0.167 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 0.833 * Height, z)
                    AddPoint(x + 0.167 * Weight, y + 0.833 * Height, z)
                    ' The fourth corner (0.167, 0.833) does not repeat the first (0.167, 1.0), so
                    ' the last side of the square is left to CLOSE.
                    CloseSegment()
                    AddPoint(x + 0.667 * Weight, y + 0.167 * Height, z)
                    AddPoint(x + 0.5 * Weight, y + 0.167 * Height, z)
                    AddPoint(x + 0.5 * Weight, y + 0.0 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.0 * Height, z)
                    CloseSegment()
                    AddPoint(x + 0.667 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 0.0 * Height, z)
                    EndSegment()
                Case "^"
                    AddPoint(x + 0.0 * Weight, y + 0.667 * Height, z)
                    AddPoint(x + 0.333 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.667 * Height, z)
                    EndSegment()
                Case "&"
                    AddPoint(x + 0.667 * Weight, y + 0.333 * Height, z)
                    AddPoint(x + 0.333 * Weight, y + 0.0 * Height, z)
                    AddPoint(x + 0.167 * Weight, y + 0.0 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 0.167 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 0.333 * Height, z)
                    AddPoint(x + 0.333 * Weight, y + 0.667 * Height, z)
                    AddPoint(x + 0.333 * Weight, y + 0.833 * Height, z)
                    AddPoint(x + 0.167 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 0.833 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 0.667 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.0 * Height, z)
                    EndSegment()
                ' A horizontal bar, two diagonals and a vertical bar. Each diagonal's midpoint is
                ' ((0.1181 + 0.5489) / 2, (0.7154 + 0.2846) / 2) = (0.3335, 0.5), the same centre
                ' the vertical bar passes through.
                Case "*"
                    AddPoint(x + 0.0 * Weight, y + 0.5 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.5 * Height, z)
                    EndSegment()
                    AddPoint(x + 0.1181 * Weight, y + 0.7154 * Height, z)
                    AddPoint(x + 0.5489 * Weight, y + 0.2846 * Height, z)
                    EndSegment()
                    AddPoint(x + 0.3335 * Weight, y + 0.8335 * Height, z)
                    AddPoint(x + 0.3335 * Weight, y + 0.1665 * Height, z)
                    EndSegment()
                    AddPoint(x + 0.5489 * Weight, y + 0.7154 * Height, z)
                    AddPoint(x + 0.1181 * Weight, y + 0.2846 * Height, z)
                    EndSegment()
                ' The two parentheses mirror each other: ( bends in to x 0.334 from the right
                ' edge, ) bends out to 0.333 from the left edge, both straight between heights
                ' 0.667 and 0.333.
                Case "("
                    AddPoint(x + 0.667 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.334 * Weight, y + 0.667 * Height, z)
                    AddPoint(x + 0.334 * Weight, y + 0.333 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.0 * Height, z)
                    EndSegment()
                Case ")"
                    AddPoint(x + 0.0 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.333 * Weight, y + 0.667 * Height, z)
                    AddPoint(x + 0.333 * Weight, y + 0.333 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 0.0 * Height, z)
                    EndSegment()
                Case "_"
                    AddPoint(x + 0.0 * Weight, y + 0.0 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.0 * Height, z)
                    EndSegment()
                ' Both arms of the plus are 0.667 long, horizontally in Weight units from 0 to
                ' 0.667 and vertically in Height units from 0.1665 to 0.8335, crossing at (0.3335,
                ' 0.5).
                Case "+"
                    AddPoint(x + 0.0 * Weight, y + 0.5 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.5 * Height, z)
                    EndSegment()
                    AddPoint(x + 0.3335 * Weight, y + 0.8335 * Height, z)
                    AddPoint(x + 0.3335 * Weight, y + 0.1665 * Height, z)
                    EndSegment()
                Case "="
                    AddPoint(x + 0.0 * Weight, y + 0.667 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.667 * Height, z)
                    EndSegment()
                    AddPoint(x + 0.0 * Weight, y + 0.333 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.333 * Height, z)
                    EndSegment()
                Case "{"
                    AddPoint(x + 0.666 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.5 * Weight, y + 0.834 * Height, z)
                    AddPoint(x + 0.5 * Weight, y + 0.667 * Height, z)
                    AddPoint(x + 0.333 * Weight, y + 0.5 * Height, z)
                    AddPoint(x + 0.5 * Weight, y + 0.333 * Height, z)
                    AddPoint(x + 0.5 * Weight, y + 0.166 * Height, z)
                    AddPoint(x + 0.666 * Weight, y + 0.0 * Height, z)
                    EndSegment()
                Case "}"
                    AddPoint(x + 0.0 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.165 * Weight, y + 0.834 * Height, z)
                    AddPoint(x + 0.165 * Weight, y + 0.667 * Height, z)
                    AddPoint(x + 0.332 * Weight, y + 0.5 * Height, z)
                    AddPoint(x + 0.165 * Weight, y + 0.333 * Height, z)
                    AddPoint(x + 0.165 * Weight, y + 0.166 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 0.0 * Height, z)
                    EndSegment()
                ' Two short vertical marks at x 0.0835, placed like the period but at heights
                ' 0.667 to 0.5 and 0.333 to 0.166.
                Case ":"
                    AddPoint(x + 0.0835 * Weight, y + 0.667 * Height, z)
                    AddPoint(x + 0.0835 * Weight, y + 0.5 * Height, z)
                    EndSegment()
                    AddPoint(x + 0.0835 * Weight, y + 0.333 * Height, z)
                    AddPoint(x + 0.0835 * Weight, y + 0.166 * Height, z)
                    EndSegment()
                ' The doubled quote in the literal is the double-quote character; it is drawn as
                ' two parallel slanted ticks whose tops are 0.167 apart.
                Case """"
                    AddPoint(x + 0.333 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.166 * Weight, y + 0.667 * Height, z)
                    EndSegment()
                    AddPoint(x + 0.5 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.333 * Weight, y + 0.667 * Height, z)
                    EndSegment()
                Case "<"
                    AddPoint(x + 0.666 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.333 * Weight, y + 0.5 * Height, z)
                    AddPoint(x + 0.666 * Weight, y + 0.0 * Height, z)
                    EndSegment()
                Case ">"
                    AddPoint(x + 0.0 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.332 * Weight, y + 0.5 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 0.0 * Height, z)
                    EndSegment()
                ' The hook of the question mark ends at (0.333, 0.332), and the dot is a separate
                ' mark from 0.165 to the baseline.
                Case "?"
                    AddPoint(x + 0.0 * Weight, y + 0.833 * Height, z)
                    AddPoint(x + 0.167 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.333 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.5 * Weight, y + 0.833 * Height, z)
                    AddPoint(x + 0.5 * Weight, y + 0.666 * Height, z)
                    AddPoint(x + 0.333 * Weight, y + 0.499 * Height, z)
                    AddPoint(x + 0.333 * Weight, y + 0.332 * Height, z)
                    EndSegment()
                    AddPoint(x + 0.333 * Weight, y + 0.165 * Height, z)
                    AddPoint(x + 0.333 * Weight, y + 0.0 * Height, z)
                    EndSegment()
                Case "|"
                    AddPoint(x + 0.333 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.333 * Weight, y + 0.0 * Height, z)
                    EndSegment()
                Case "\"
                    AddPoint(x + 0.0 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.0 * Height, z)
                    EndSegment()
                Case "/"
                    AddPoint(x + 0.667 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 0.0 * Height, z)
                    EndSegment()
                Case "["
                    AddPoint(x + 0.667 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.333 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.333 * Weight, y + 0.0 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.0 * Height, z)
                    EndSegment()
                Case "]"
                    AddPoint(x + 0.0 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.333 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.333 * Weight, y + 0.0 * Height, z)
                    AddPoint(x + 0.0 * Weight, y + 0.0 * Height, z)
                    EndSegment()
                ' The lower stroke of the semicolon runs below the baseline and left of the cell:
                ' its last point is (-0.0835, -0.167) in cell units, which with pt = (10, 5, 0),
                ' Weight = 2 and Height = 4 is (9.833, 4.332).
                Case ";"
                    AddPoint(x + 0.0835 * Weight, y + 0.667 * Height, z)
                    AddPoint(x + 0.0835 * Weight, y + 0.5 * Height, z)
                    EndSegment()
                    AddPoint(x + 0.0835 * Weight, y + 0.333 * Height, z)
                    AddPoint(x + 0.0835 * Weight, y + 0.0 * Height, z)
                    AddPoint(x - 0.0835 * Weight, y - 0.167 * Height, z)
                    EndSegment()
                ' The apostrophe sits at the right of the cell, from (0.667, 1.0) to (0.5, 0.667),
                ' while the ticks of the double quote sit between 0.166 and 0.5.
                Case "'"
                    AddPoint(x + 0.667 * Weight, y + 1.0 * Height, z)
                    AddPoint(x + 0.5 * Weight, y + 0.667 * Height, z)
                    EndSegment()
                ' The comma uses the same stroke as the semicolon's lower part, including the tail
                ' that leaves the cell below and to the left.
                Case ","
                    AddPoint(x + 0.0835 * Weight, y + 0.333 * Height, z)
                    AddPoint(x + 0.0835 * Weight, y + 0.0 * Height, z)
                    AddPoint(x - 0.0835 * Weight, y - 0.167 * Height, z)
                    EndSegment()
                ' One stroke from (0, 0.5) that rises to 0.625, falls to 0.375 and returns to
                ' mid-height at (0.667, 0.5).
                Case "~"
                    AddPoint(x + 0.0 * Weight, y + 0.5 * Height, z)
                    AddPoint(x + 0.166 * Weight, y + 0.625 * Height, z)
                    AddPoint(x + 0.501 * Weight, y + 0.375 * Height, z)
                    AddPoint(x + 0.667 * Weight, y + 0.5 * Height, z)
                    EndSegment()
                ' The last glyph; any character not listed in this Select Case sends nothing.
                Case "`"
                    AddPoint(x + 0.067 * Weight, y + 0.875 * Height, z)
                    AddPoint(x + 0.134 * Weight, y + 0.937 * Height, z)
                    AddPoint(x + 0.333 * Weight, y + 0.75 * Height, z)
                    EndSegment()
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Returns the wrapped pattern object itself, so callers can use members this class does not
    ''' wrap; calls made that way do not go through DoCommand here.
    ''' </summary>
    Public Function AskObject() As Object
        Return _Pattern
    End Function

    ''' <summary>
    ''' Returns the application object given to the constructor, the same object every command in
    ''' this class is sent to.
    ''' </summary>
    Public Function AskParentObject() As Object
        Return _pmapp
    End Function
End Class
End Namespace
