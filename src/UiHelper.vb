''' <summary>
''' Swaps Form1 between its listbox and its checklist view, resizing the form for each.
''' </summary>
Module UiHelper
	Public Sub delete()
		'Hide listbox, show checklist
		Form1.lb.Visible = False
		Form1.lbc.Visible = True
		Form1.Height = 516
	End Sub

	Public Sub log()
		Form1.lbc.Visible = False
		Form1.lb.Visible = True
		Form1.Height = 475
	End Sub

End Module
