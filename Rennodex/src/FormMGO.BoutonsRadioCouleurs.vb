' Forwards the selection of each radio button from RadioButton61 to RadioButton141 to
' RadioButtonCouleursMGO, as a pair made of the button's Tag text and the number in its name. The
' 81 handlers are independent copies of one pattern. Each reads only the control it names, keeps
' no state of its own and returns nothing, so every effect of a selection happens inside
' RadioButtonCouleursMGO. Handlers up to 133 have no Handles clause, while 134 to 141 are bound
' through Handles on their WithEvents fields. Because the class is partial, any other part of
' FormMGO that names a base type must name this same Form type.
Partial Class FormMGO
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Every handler in this class follows one rule. It acts only for the button that has just
    ''' become checked. It passes RadioButtonCouleursMGO that button's Tag text and the number in
    ''' the button's own name.
    ''' </summary>
    Private Sub RadioButton61_CheckedChanged(sender As Object, e As EventArgs)
        ' Within one container, checking a radio button unchecks its sibling, and both raise
        ' CheckedChanged. This test drops the event from the button being unchecked, so one
        ' selection gives one call.
        If RadioButton61.Checked = True Then
            ' Tag.ToString throws NullReferenceException when Tag is Nothing, so every button must
            ' have a Tag before it can be checked.
            RadioButtonCouleursMGO(RadioButton61.Tag.ToString, 61)
        End If
    End Sub

    ''' <summary>
    ''' Without a Handles clause this sub runs only when an AddHandler statement attaches it to an
    ''' event, or when code calls it directly. Checking RadioButton62 does nothing by itself.
    ''' </summary>
    Private Sub RadioButton62_CheckedChanged(sender As Object, e As EventArgs)

        ' Assigning Checked = True from code raises this event as well, so a selection made in
        ' code reaches RadioButtonCouleursMGO just as a click does.
        If RadioButton62.Checked = True Then
            ' The literal passed here must stay equal to the control's suffix. A copied handler
            ' that keeps the old literal would send the wrong number alongside the right Tag.
            RadioButtonCouleursMGO(RadioButton62.Tag.ToString, 62)
        End If
    End Sub

    ''' <summary>
    ''' Arrow keys move the check from button to button inside one container, and Space checks the
    ''' focused button. Each step raises CheckedChanged, so walking across five buttons with the
    ''' keyboard makes five calls.
    ''' </summary>
    Private Sub RadioButton63_CheckedChanged(sender As Object, e As EventArgs)

        ' Clicking a button that is already checked leaves Checked unchanged, so no event fires
        ' and the colours are not applied a second time.
        If RadioButton63.Checked = True Then
            ' An exception thrown by RadioButtonCouleursMGO is not caught here. It leaves the
            ' event and reaches the form's message loop as an unhandled UI-thread exception.
            RadioButtonCouleursMGO(RadioButton63.Tag.ToString, 63)
        End If
    End Sub

    Private Sub RadioButton64_CheckedChanged(sender As Object, e As EventArgs)
        ' Radio buttons uncheck each other only within the same parent container. A button placed
        ' in another panel can stay checked alongside this one, and each fires its own call.
        If RadioButton64.Checked = True Then
            ' If RadioButtonCouleursMGO itself sets Checked on another button, that button's
            ' handler runs nested inside this call and finishes before this one returns.
            RadioButtonCouleursMGO(RadioButton64.Tag.ToString, 64)
        End If
    End Sub

    Private Sub RadioButton65_CheckedChanged(sender As Object, e As EventArgs)

        ' Unchecking this button from code raises CheckedChanged with Checked False, which this
        ' test ignores, so clearing a selection applies nothing.
        If RadioButton65.Checked = True Then
            ' Setting Checked to True from code on a button that is already checked raises
            ' nothing. To force a second call, the button must first be unchecked.
            RadioButtonCouleursMGO(RadioButton65.Tag.ToString, 65)
        End If
    End Sub

    Private Sub RadioButton66_CheckedChanged(sender As Object, e As EventArgs)
        ' CheckedChanged is raised after Checked has taken its new value, so this test reads the
        ' state that the change produced, never the previous one.
        If RadioButton66.Checked = True Then
            ' Tag is an Object. For a Tag that is not a String, ToString yields that type's own
            ' text, and that text is what RadioButtonCouleursMGO receives.
            RadioButtonCouleursMGO(RadioButton66.Tag.ToString, 66)
        End If
    End Sub

    Private Sub RadioButton67_CheckedChanged(sender As Object, e As EventArgs)

        ' The Tag is read when the event fires, not when the form is built. Changing Tag at
        ' runtime changes what the next selection of this button sends.
        If RadioButton67.Checked = True Then
            ' The call runs synchronously on the UI thread inside the event, so the form does not
            ' respond to input until RadioButtonCouleursMGO returns.
            RadioButtonCouleursMGO(RadioButton67.Tag.ToString, 67)
        End If
    End Sub

    Private Sub RadioButton68_CheckedChanged(sender As Object, e As EventArgs)

        If RadioButton68.Checked = True Then
            ' Worked case: with Tag holding the String "abc", checking RadioButton68 results in
            ' the call RadioButtonCouleursMGO("abc", 68).
            RadioButtonCouleursMGO(RadioButton68.Tag.ToString, 68)
        End If
    End Sub

    Private Sub RadioButton69_CheckedChanged(sender As Object, e As EventArgs)

        If RadioButton69.Checked = True Then
            ' A Tag set to an empty String passes "" without error, unlike a Tag left as Nothing.
            RadioButtonCouleursMGO(RadioButton69.Tag.ToString, 69)
        End If
    End Sub

    Private Sub RadioButton70_CheckedChanged(sender As Object, e As EventArgs)
        ' Comparing with True gives the same result as testing Checked alone, because Checked is a
        ' plain Boolean and cannot be Nothing.
        If RadioButton70.Checked = True Then
            RadioButtonCouleursMGO(RadioButton70.Tag.ToString, 70)
        End If
    End Sub

    Private Sub RadioButton71_CheckedChanged(sender As Object, e As EventArgs)

        If RadioButton71.Checked = True Then
            ' A button that is hidden or disabled still raises CheckedChanged when code changes
            ' its Checked value, so the call happens even though the user cannot see or click it.
            RadioButtonCouleursMGO(RadioButton71.Tag.ToString, 71)
        End If
    End Sub

    ''' <summary>
    ''' Being Private, this handler and its siblings can be called or attached only from code inside
    ''' FormMGO.
    ''' </summary>
    Private Sub RadioButton72_CheckedChanged(sender As Object, e As EventArgs)

        If RadioButton72.Checked = True Then
            RadioButtonCouleursMGO(RadioButton72.Tag.ToString, 72)
        End If
    End Sub

    Private Sub RadioButton73_CheckedChanged(sender As Object, e As EventArgs)

        If RadioButton73.Checked = True Then
            ' Two buttons may carry identical Tag text. The second argument is what still tells
            ' them apart, so the same Tag on RadioButton72 and RadioButton73 still arrives as 72
            ' and 73.
            RadioButtonCouleursMGO(RadioButton73.Tag.ToString, 73)
        End If
    End Sub

    Private Sub RadioButton74_CheckedChanged(sender As Object, e As EventArgs)
        ' When AutoCheck is False, a click leaves Checked unchanged and no event fires. Only a
        ' change made from code then reaches this call.
        If RadioButton74.Checked = True Then
            ' Handler numbers run from 61 to 141 without a gap, and each number belongs to exactly
            ' one button and one handler.
            RadioButtonCouleursMGO(RadioButton74.Tag.ToString, 74)
        End If
    End Sub

    Private Sub RadioButton75_CheckedChanged(sender As Object, e As EventArgs)

        If RadioButton75.Checked = True Then
            ' The sender argument is ignored. If this sub were attached to another button's event,
            ' it would still test and forward RadioButton75's state, not that button's.
            RadioButtonCouleursMGO(RadioButton75.Tag.ToString, 75)
        End If
    End Sub

    Private Sub RadioButton76_CheckedChanged(sender As Object, e As EventArgs)
        If RadioButton76.Checked = True Then
            RadioButtonCouleursMGO(RadioButton76.Tag.ToString, 76)
        End If
    End Sub

    Private Sub RadioButton77_CheckedChanged(sender As Object, e As EventArgs)

        If RadioButton77.Checked = True Then
            ' The handler names RadioButton77 directly, so removing that control from the form
            ' stops this sub from compiling until the sub is removed as well.
            RadioButtonCouleursMGO(RadioButton77.Tag.ToString, 77)
        End If
    End Sub

    Private Sub RadioButton78_CheckedChanged(sender As Object, e As EventArgs)

        If RadioButton78.Checked = True Then
            RadioButtonCouleursMGO(RadioButton78.Tag.ToString, 78)
        End If
    End Sub

    Private Sub RadioButton79_CheckedChanged(sender As Object, e As EventArgs)
        If RadioButton79.Checked = True Then
            ' Nothing is returned or stored here. Any result of the selection exists only as
            ' whatever RadioButtonCouleursMGO changes.
            RadioButtonCouleursMGO(RadioButton79.Tag.ToString, 79)
        End If
    End Sub

    Private Sub RadioButton80_CheckedChanged(sender As Object, e As EventArgs)

        If RadioButton80.Checked = True Then
            RadioButtonCouleursMGO(RadioButton80.Tag.ToString, 80)
        End If
    End Sub

    Private Sub RadioButton81_CheckedChanged(sender As Object, e As EventArgs)
        If RadioButton81.Checked = True Then
            ' Setting Checked from a thread other than the UI thread would raise this handler on
            ' that thread. Changes must be marshalled to the UI thread with Invoke.
            RadioButtonCouleursMGO(RadioButton81.Tag.ToString, 81)
        End If
    End Sub

    Private Sub RadioButton82_CheckedChanged(sender As Object, e As EventArgs)

        If RadioButton82.Checked = True Then
            ' Checking RadioButton81 and then RadioButton82 from code runs two calls in that
            ' order. The second starts only after the first has returned.
            RadioButtonCouleursMGO(RadioButton82.Tag.ToString, 82)
        End If
    End Sub

    Private Sub RadioButton83_CheckedChanged(sender As Object, e As EventArgs)

        If RadioButton83.Checked = True Then
            RadioButtonCouleursMGO(RadioButton83.Tag.ToString, 83)
        End If
    End Sub

    Private Sub RadioButton84_CheckedChanged(sender As Object, e As EventArgs)
        If RadioButton84.Checked = True Then
            ' The EventArgs carries no data about the change, which is why the state is read back
            ' from the control itself.
            RadioButtonCouleursMGO(RadioButton84.Tag.ToString, 84)
        End If
    End Sub

    Private Sub RadioButton85_CheckedChanged(sender As Object, e As EventArgs)

        If RadioButton85.Checked = True Then
            ' The sub's name plays no part in binding. Renaming it keeps any AddHandler working as
            ' long as the AddressOf refers to the new name.
            RadioButtonCouleursMGO(RadioButton85.Tag.ToString, 85)
        End If
    End Sub

    Private Sub RadioButton86_CheckedChanged(sender As Object, e As EventArgs)

        If RadioButton86.Checked = True Then
            RadioButtonCouleursMGO(RadioButton86.Tag.ToString, 86)
        End If
    End Sub

    Private Sub RadioButton87_CheckedChanged(sender As Object, e As EventArgs)
        If RadioButton87.Checked = True Then
            ' Changing Checked from code without triggering this call requires detaching the
            ' handler with RemoveHandler beforehand and attaching it again afterwards.
            ' SuspendLayout does not hold back events.
            RadioButtonCouleursMGO(RadioButton87.Tag.ToString, 87)
        End If
    End Sub

    Private Sub RadioButton88_CheckedChanged(sender As Object, e As EventArgs)

        If RadioButton88.Checked = True Then
            RadioButtonCouleursMGO(RadioButton88.Tag.ToString, 88)
        End If
    End Sub

    Private Sub RadioButton89_CheckedChanged(sender As Object, e As EventArgs)
        If RadioButton89.Checked = True Then
            ' Both arguments are values computed for the call. Even if the parameters were ByRef,
            ' an assignment inside RadioButtonCouleursMGO could not alter this button's Tag or the
            ' literal.
            RadioButtonCouleursMGO(RadioButton89.Tag.ToString, 89)
        End If
    End Sub

    Private Sub RadioButton90_CheckedChanged(sender As Object, e As EventArgs)

        If RadioButton90.Checked = True Then
            RadioButtonCouleursMGO(RadioButton90.Tag.ToString, 90)
        End If
    End Sub

    Private Sub RadioButton91_CheckedChanged(sender As Object, e As EventArgs)
        If RadioButton91.Checked = True Then
            ' With AutoCheck on, setting Checked to True from code also unchecks the sibling, so
            ' code produces the same single call that a click does.
            RadioButtonCouleursMGO(RadioButton91.Tag.ToString, 91)
        End If
    End Sub

    Private Sub RadioButton92_CheckedChanged(sender As Object, e As EventArgs)
        If RadioButton92.Checked = True Then
            RadioButtonCouleursMGO(RadioButton92.Tag.ToString, 92)
        End If
    End Sub

    Private Sub RadioButton93_CheckedChanged(sender As Object, e As EventArgs)

        If RadioButton93.Checked = True Then
            ' If the call throws, the button stays checked and its sibling stays cleared, since
            ' both changed before this event. The visible selection can then differ from what the
            ' call completed.
            RadioButtonCouleursMGO(RadioButton93.Tag.ToString, 93)
        End If
    End Sub

    Private Sub RadioButton94_CheckedChanged(sender As Object, e As EventArgs)

        If RadioButton94.Checked = True Then
            RadioButtonCouleursMGO(RadioButton94.Tag.ToString, 94)
        End If
    End Sub

    Private Sub RadioButton95_CheckedChanged(sender As Object, e As EventArgs)
        If RadioButton95.Checked = True Then
            ' PerformClick on this button checks it as a click would, so it too reaches this call.
            RadioButtonCouleursMGO(RadioButton95.Tag.ToString, 95)
        End If
    End Sub

    Private Sub RadioButton96_CheckedChanged(sender As Object, e As EventArgs)
        If RadioButton96.Checked = True Then
            RadioButtonCouleursMGO(RadioButton96.Tag.ToString, 96)
        End If
    End Sub

    Private Sub RadioButton97_CheckedChanged(sender As Object, e As EventArgs)
        If RadioButton97.Checked = True Then
            RadioButtonCouleursMGO(RadioButton97.Tag.ToString, 97)
        End If
    End Sub

    Private Sub RadioButton98_CheckedChanged(sender As Object, e As EventArgs)
        If RadioButton98.Checked = True Then
            RadioButtonCouleursMGO(RadioButton98.Tag.ToString, 98)
        End If
    End Sub

    Private Sub RadioButton99_CheckedChanged(sender As Object, e As EventArgs)

        If RadioButton99.Checked = True Then
            RadioButtonCouleursMGO(RadioButton99.Tag.ToString, 99)
        End If
    End Sub

    Private Sub RadioButton100_CheckedChanged(sender As Object, e As EventArgs)
        If RadioButton100.Checked = True Then
            ' The second argument is fixed when the code is compiled, while the first comes from
            ' runtime state. Only the Tag can be changed without editing this handler.
            RadioButtonCouleursMGO(RadioButton100.Tag.ToString, 100)
        End If
    End Sub

    Private Sub RadioButton101_CheckedChanged(sender As Object, e As EventArgs)
        If RadioButton101.Checked = True Then
            RadioButtonCouleursMGO(RadioButton101.Tag.ToString, 101)
        End If
    End Sub

    Private Sub RadioButton102_CheckedChanged(sender As Object, e As EventArgs)
        If RadioButton102.Checked = True Then
            RadioButtonCouleursMGO(RadioButton102.Tag.ToString, 102)
        End If
    End Sub

    Private Sub RadioButton103_CheckedChanged(sender As Object, e As EventArgs)
        If RadioButton103.Checked = True Then
            RadioButtonCouleursMGO(RadioButton103.Tag.ToString, 103)
        End If
    End Sub

    Private Sub RadioButton104_CheckedChanged(sender As Object, e As EventArgs)

        If RadioButton104.Checked = True Then
            RadioButtonCouleursMGO(RadioButton104.Tag.ToString, 104)
        End If
    End Sub

    Private Sub RadioButton105_CheckedChanged(sender As Object, e As EventArgs)

        If RadioButton105.Checked = True Then
            RadioButtonCouleursMGO(RadioButton105.Tag.ToString, 105)
        End If
    End Sub

    Private Sub RadioButton106_CheckedChanged(sender As Object, e As EventArgs)
        If RadioButton106.Checked = True Then
            RadioButtonCouleursMGO(RadioButton106.Tag.ToString, 106)
        End If
    End Sub

    Private Sub RadioButton107_CheckedChanged(sender As Object, e As EventArgs)

        If RadioButton107.Checked = True Then
            RadioButtonCouleursMGO(RadioButton107.Tag.ToString, 107)
        End If
    End Sub

    Private Sub RadioButton108_CheckedChanged(sender As Object, e As EventArgs)

        If RadioButton108.Checked = True Then
            RadioButtonCouleursMGO(RadioButton108.Tag.ToString, 108)
        End If
    End Sub

    Private Sub RadioButton109_CheckedChanged(sender As Object, e As EventArgs)

        If RadioButton109.Checked = True Then
            RadioButtonCouleursMGO(RadioButton109.Tag.ToString, 109)
        End If
    End Sub

    Private Sub RadioButton110_CheckedChanged(sender As Object, e As EventArgs)
        If RadioButton110.Checked = True Then
            RadioButtonCouleursMGO(RadioButton110.Tag.ToString, 110)
        End If
    End Sub

    Private Sub RadioButton111_CheckedChanged(sender As Object, e As EventArgs)
        If RadioButton111.Checked = True Then
            RadioButtonCouleursMGO(RadioButton111.Tag.ToString, 111)
        End If
    End Sub

    Private Sub RadioButton112_CheckedChanged(sender As Object, e As EventArgs)
        If RadioButton112.Checked = True Then
            RadioButtonCouleursMGO(RadioButton112.Tag.ToString, 112)
        End If
    End Sub

    Private Sub RadioButton113_CheckedChanged(sender As Object, e As EventArgs)
        If RadioButton113.Checked = True Then
            RadioButtonCouleursMGO(RadioButton113.Tag.ToString, 113)
        End If
    End Sub

    Private Sub RadioButton114_CheckedChanged(sender As Object, e As EventArgs)

        If RadioButton114.Checked = True Then
            ' For a Tag holding the Integer 5, ToString gives "5", so the call would be
            ' RadioButtonCouleursMGO("5", 114).
            RadioButtonCouleursMGO(RadioButton114.Tag.ToString, 114)
        End If
    End Sub

    Private Sub RadioButton115_CheckedChanged(sender As Object, e As EventArgs)
        If RadioButton115.Checked = True Then
            RadioButtonCouleursMGO(RadioButton115.Tag.ToString, 115)
        End If
    End Sub

    Private Sub RadioButton116_CheckedChanged(sender As Object, e As EventArgs)
        If RadioButton116.Checked = True Then
            RadioButtonCouleursMGO(RadioButton116.Tag.ToString, 116)
        End If
    End Sub

    Private Sub RadioButton117_CheckedChanged(sender As Object, e As EventArgs)
        If RadioButton117.Checked = True Then
            RadioButtonCouleursMGO(RadioButton117.Tag.ToString, 117)
        End If
    End Sub

    Private Sub RadioButton118_CheckedChanged(sender As Object, e As EventArgs)
        If RadioButton118.Checked = True Then
            RadioButtonCouleursMGO(RadioButton118.Tag.ToString, 118)
        End If
    End Sub

    Private Sub RadioButton119_CheckedChanged(sender As Object, e As EventArgs)

        If RadioButton119.Checked = True Then
            RadioButtonCouleursMGO(RadioButton119.Tag.ToString, 119)
        End If
    End Sub

    Private Sub RadioButton120_CheckedChanged(sender As Object, e As EventArgs)
        If RadioButton120.Checked = True Then
            RadioButtonCouleursMGO(RadioButton120.Tag.ToString, 120)
        End If
    End Sub

    Private Sub RadioButton121_CheckedChanged(sender As Object, e As EventArgs)
        If RadioButton121.Checked = True Then
            RadioButtonCouleursMGO(RadioButton121.Tag.ToString, 121)
        End If
    End Sub

    Private Sub RadioButton122_CheckedChanged(sender As Object, e As EventArgs)

        If RadioButton122.Checked = True Then
            RadioButtonCouleursMGO(RadioButton122.Tag.ToString, 122)
        End If
    End Sub

    Private Sub RadioButton123_CheckedChanged(sender As Object, e As EventArgs)

        If RadioButton123.Checked = True Then
            RadioButtonCouleursMGO(RadioButton123.Tag.ToString, 123)
        End If
    End Sub

    Private Sub RadioButton124_CheckedChanged(sender As Object, e As EventArgs)

        If RadioButton124.Checked = True Then
            RadioButtonCouleursMGO(RadioButton124.Tag.ToString, 124)
        End If
    End Sub

    Private Sub RadioButton125_CheckedChanged(sender As Object, e As EventArgs)
        If RadioButton125.Checked = True Then
            RadioButtonCouleursMGO(RadioButton125.Tag.ToString, 125)
        End If
    End Sub

    Private Sub RadioButton126_CheckedChanged(sender As Object, e As EventArgs)
        If RadioButton126.Checked = True Then
            RadioButtonCouleursMGO(RadioButton126.Tag.ToString, 126)
        End If
    End Sub

    Private Sub RadioButton127_CheckedChanged(sender As Object, e As EventArgs)

        If RadioButton127.Checked = True Then
            RadioButtonCouleursMGO(RadioButton127.Tag.ToString, 127)
        End If
    End Sub

    Private Sub RadioButton128_CheckedChanged(sender As Object, e As EventArgs)
        If RadioButton128.Checked = True Then
            ' Every handler from 61 to 133 repeats this exact test-and-call. A change to the
            ' forwarding rule must be made in each copy, or the buttons will behave differently.
            RadioButtonCouleursMGO(RadioButton128.Tag.ToString, 128)
        End If
    End Sub

    Private Sub RadioButton129_CheckedChanged(sender As Object, e As EventArgs)

        If RadioButton129.Checked = True Then
            RadioButtonCouleursMGO(RadioButton129.Tag.ToString, 129)
        End If
    End Sub

    Private Sub RadioButton130_CheckedChanged(sender As Object, e As EventArgs)

        If RadioButton130.Checked = True Then
            RadioButtonCouleursMGO(RadioButton130.Tag.ToString, 130)
        End If
    End Sub

    Private Sub RadioButton131_CheckedChanged(sender As Object, e As EventArgs)
        If RadioButton131.Checked = True Then
            RadioButtonCouleursMGO(RadioButton131.Tag.ToString, 131)
        End If
    End Sub

    Private Sub RadioButton132_CheckedChanged(sender As Object, e As EventArgs)

        If RadioButton132.Checked = True Then
            RadioButtonCouleursMGO(RadioButton132.Tag.ToString, 132)
        End If
    End Sub

    Private Sub RadioButton133_CheckedChanged(sender As Object, e As EventArgs)

        If RadioButton133.Checked = True Then
            RadioButtonCouleursMGO(RadioButton133.Tag.ToString, 133)
        End If
    End Sub

    ''' <summary>
    ''' The Handles clause attaches this sub to RadioButton134.CheckedChanged, which requires
    ''' RadioButton134 to be declared WithEvents. Deleting the clause detaches the handler.
    ''' </summary>
    Private Sub RadioButton134_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton134.CheckedChanged

        ' sender is not read, because the button is named directly. This sub therefore always
        ' tests and passes RadioButton134, whichever control raised the event.
        If RadioButton134.Checked = True Then
            RadioButtonCouleursMGO(RadioButton134.Tag.ToString, 134)
        End If
    End Sub

    ''' <summary>
    ''' This handler and the ones after it are bound by Handles. An additional AddHandler on the
    ''' same event would make RadioButtonCouleursMGO run twice per selection.
    ''' </summary>
    Private Sub RadioButton135_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton135.CheckedChanged

        ' Handles binds the handler when the WithEvents field is assigned during form
        ' construction. If the designer sets this button's Checked to True after that point, the
        ' call runs before the form is shown.
        If RadioButton135.Checked = True Then
            RadioButtonCouleursMGO(RadioButton135.Tag.ToString, 135)
        End If
    End Sub

    ''' <summary>
    ''' Assigning a new control to the RadioButton136 field moves the Handles binding to that
    ''' control. Setting the field to Nothing detaches the handler.
    ''' </summary>
    Private Sub RadioButton136_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton136.CheckedChanged

        If RadioButton136.Checked = True Then
            RadioButtonCouleursMGO(RadioButton136.Tag.ToString, 136)
        End If
    End Sub

    ''' <summary>
    ''' The Handles clause needs the RadioButton137 WithEvents field. Deleting the control in the
    ''' designer while this clause remains stops compilation.
    ''' </summary>
    Private Sub RadioButton137_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton137.CheckedChanged

        If RadioButton137.Checked = True Then
            RadioButtonCouleursMGO(RadioButton137.Tag.ToString, 137)
        End If
    End Sub

    ''' <summary>
    ''' Each Handles clause binds only its own sub to its own button, so detaching one handler
    ''' leaves the other buttons working.
    ''' </summary>
    Private Sub RadioButton138_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton138.CheckedChanged

        If RadioButton138.Checked = True Then
            RadioButtonCouleursMGO(RadioButton138.Tag.ToString, 138)
        End If
    End Sub

    ''' <summary>
    ''' Worked case: clicking RadioButton139 while RadioButton138 is checked in the same container
    ''' raises CheckedChanged on both. The handler for 138 sees Checked False and skips, and this
    ''' one calls RadioButtonCouleursMGO with 139.
    ''' </summary>
    Private Sub RadioButton139_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton139.CheckedChanged

        If RadioButton139.Checked = True Then
            RadioButtonCouleursMGO(RadioButton139.Tag.ToString, 139)
        End If
    End Sub

    Private Sub RadioButton140_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton140.CheckedChanged

        If RadioButton140.Checked = True Then
            RadioButtonCouleursMGO(RadioButton140.Tag.ToString, 140)
        End If
    End Sub

    ''' <summary>
    ''' A further button would need its own handler of this shape, a Tag that is not Nothing, and
    ''' either a Handles clause or an AddHandler. Without the binding it can be checked but makes no
    ''' call.
    ''' </summary>
    Private Sub RadioButton141_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton141.CheckedChanged

        If RadioButton141.Checked = True Then
            RadioButtonCouleursMGO(RadioButton141.Tag.ToString, 141)
        End If
    End Sub

End Class
