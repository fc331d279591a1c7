Option Compare Text
Option Strict Off
Option Explicit On
Partial Friend Class Formcreateacte
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to this check box, and assigning a different CheckBox
    ''' to the field moves those bindings to the new instance.
    ''' </summary>
    Public WithEvents CheckEXCLUPS As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' CheckStateChanged also fires when code sets the state, not only on a click. The enchargement
    ''' test keeps loading from marking the form as changed.
    ''' </summary>
    Private Sub Check1_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check1.CheckStateChanged


        ' The same test and flag recur in most handlers below, and each control has its own copy.
        ' A new control added to the form needs a handler of this shape, or its edits will reach
        ' none of the modified flags.
        If enchargement = False Then
            ' Nothing in these handlers ever clears modifie, so checking and then unchecking the
            ' box still leaves it True. The flag records that an edit happened, not that the state
            ' differs from what was loaded.
            modifie = True
        End If
    End Sub
    Private Sub Check10_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check10.CheckStateChanged


        ' Check10 follows the Check1 rule: any change after loading raises modifie, whichever way
        ' the box moves.
        If enchargement = False Then
            modifie = True
        End If
    End Sub
    Private Sub Check11_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check11.CheckStateChanged

        If enchargement = False Then
            modifie = True
        End If
    End Sub
    Private Sub Check12_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check12.CheckStateChanged

        If enchargement = False Then
            modifie = True
        End If
    End Sub
    Private Sub Check13_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check13.CheckStateChanged


        If enchargement = False Then
            modifie = True
        End If
    End Sub
    Private Sub Check14_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check14.CheckStateChanged

        If enchargement = False Then
            ' Check14 through Check19 all feed modifie, so once the flag is set none of them can
            ' be told apart.
            modifie = True
        End If
    End Sub
    Private Sub Check15_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check15.CheckStateChanged


        If enchargement = False Then
            modifie = True
        End If
    End Sub
    Private Sub Check16_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check16.CheckStateChanged


        If enchargement = False Then
            modifie = True
        End If
    End Sub
    Private Sub Check17_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check17.CheckStateChanged

        If enchargement = False Then
            modifie = True
        End If
    End Sub
    Private Sub Check18_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check18.CheckStateChanged

        If enchargement = False Then
            modifie = True
        End If
    End Sub
    Private Sub Check19_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check19.CheckStateChanged

        If enchargement = False Then
            modifie = True
        End If
    End Sub
    Private Sub Check2_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check2.CheckStateChanged

        If enchargement = False Then
            modifie = True
        End If
    End Sub
    ''' <summary>
    ''' Unlike the other handlers this one ignores enchargement, so setting Check20 while loading
    ''' also rewrites Text9 and Text10. It sets no modified flag itself.
    ''' </summary>
    Private Sub Check20_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check20.CheckStateChanged
        ' Checked gives 100 and 100. Unchecked, the values depend on typps: "R" gives 70 and 85,
        ' anything else gives 60 and 80.
        If Check20.CheckState = System.Windows.Forms.CheckState.Checked Then
            ' Whether the loaded values of Text9 and Text10 survive depends on order. If loading
            ' fills them before setting Check20, a state change on Check20 then overwrites them.
            Text9.Text = "100"
            ' Example with typps "R": checking gives 100/100, unchecking then gives 70/85, and
            ' checking again restores 100/100 whatever typps holds.
            Text10.Text = "100"
        Else
            ' Option Compare Text makes this comparison case-insensitive, so "r" also selects the
            ' 70/85 pair.
            If typps = "R" Then
                ' typps is read only at the moment the state changes, so a later change to typps
                ' leaves Text9 and Text10 alone until Check20 toggles again.
                Text9.Text = "70"
                Text10.Text = "85"
            Else
                ' Every typps value other than "R" lands here, so a new type needs its own branch
                ' if it should get different values.
                Text9.Text = "60"
                Text10.Text = "80"
            End If
        End If

    End Sub
    ''' <summary>
    ''' This and Check22 set modifiet rather than modifie.
    ''' </summary>
    Private Sub Check21_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check21.CheckStateChanged


        If enchargement = False Then
            ' A change to Check21 leaves modifie as it was, so code that looks only at modifie
            ' will not see it.
            modifiet = True
        End If
    End Sub
    Private Sub Check22_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check22.CheckStateChanged


        If enchargement = False Then
            ' Like Check21, a change here raises modifiet and no other flag.
            modifiet = True
        End If
    End Sub
    Private Sub Check23_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check23.CheckStateChanged


        If enchargement = False Then
            ' Check23 to Check26 and Check28 go back to the common modifie flag.
            modifie = True
        End If
    End Sub
    Private Sub Check24_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check24.CheckStateChanged


        If enchargement = False Then
            modifie = True
        End If
    End Sub
    Private Sub Check25_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check25.CheckStateChanged


        If enchargement = False Then
            modifie = True
        End If
    End Sub
    Private Sub Check26_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check26.CheckStateChanged


        If enchargement = False Then
            modifie = True
        End If
    End Sub
    ''' <summary>
    ''' This and Checksmg set modifiez rather than modifie.
    ''' </summary>
    Private Sub Check27_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check27.CheckStateChanged


        If enchargement = False Then
            modifiez = True
        End If
    End Sub
    Private Sub Check28_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check28.CheckStateChanged


        ' Check28 sits next to the modifiez check boxes in name only, and it raises modifie like
        ' the common group.
        If enchargement = False Then
            modifie = True
        End If
    End Sub
    Private Sub Check3_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check3.CheckStateChanged


        If enchargement = False Then
            modifie = True
        End If
    End Sub
    Private Sub Check4_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check4.CheckStateChanged


        If enchargement = False Then
            ' Check3 and Check4 count a change in either direction, unlike Check5 below, which
            ' counts only checking.
            modifie = True
        End If
    End Sub
    ''' <summary>
    ''' Only the checked state has an effect here. Text7 and Text8 are enabled even while loading,
    ''' but the change is flagged only after loading. Unchecking leaves both fields as they are and
    ''' sets no flag.
    ''' </summary>
    Private Sub Check5_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check5.CheckStateChanged
        ' Example after loading: checking Check5 enables Text7 and Text8 and sets modifie.
        ' Unchecking it then leaves both fields enabled and modifie still True from the first
        ' step.
        If Check5.CheckState = System.Windows.Forms.CheckState.Checked Then
            Text7.Enabled = True
            Text8.Enabled = True
            If enchargement = False Then
                modifie = True
            End If
        Else

        End If

    End Sub
    Private Sub Check6_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check6.CheckStateChanged


        If enchargement = False Then
            ' Check6 to Check9 keep the common rule, so a state set in code while enchargement is
            ' True is ignored.
            modifie = True
        End If
    End Sub
    Private Sub Check7_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check7.CheckStateChanged


        If enchargement = False Then
            modifie = True
        End If
    End Sub
    Private Sub Check8_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check8.CheckStateChanged


        If enchargement = False Then
            modifie = True
        End If
    End Sub
    Private Sub Check9_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check9.CheckStateChanged


        If enchargement = False Then
            modifie = True
        End If
    End Sub
    ''' <summary>
    ''' The method name's casing differs from the control Checksmg. This does no harm, since VB
    ''' identifiers ignore case and the Handles clause does the binding.
    ''' </summary>
    Private Sub CheckSMG_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Checksmg.CheckStateChanged

        If enchargement = False Then
            modifiez = True
        End If
    End Sub
    ''' <summary>
    ''' TextChanged fires both when the user types and when a list selection changes the text, so
    ''' either one counts as a change.
    ''' </summary>
    Private Sub Combogfd_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combogfd.TextChanged

        ' Setting the text to the value it already has raises no TextChanged event, so reselecting
        ' the item already shown does not mark the form as changed.
        If enchargement = False Then
            modifie = True
        End If
    End Sub
    Private Sub Combogfg_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combogfg.TextChanged


        If enchargement = False Then
            modifie = True
        End If
    End Sub
    Private Sub Combonomenc_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combonomenc.TextChanged


        ' All three combo boxes feed modifie, never modifiet or modifiez.
        If enchargement = False Then
            modifie = True
        End If
    End Sub
End Class
