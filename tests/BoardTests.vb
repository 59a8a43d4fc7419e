Imports Evdenex.DrawingInterface
Imports Xunit

''' <summary>
''' The names the panel raises and the tools it applies, joined to what the controller handles.
''' </summary>
Public Class BoardTests
  <Fact>
  Public Sub EveryRaisedModeIsOneTheControllerSwitches()
    Assert.Equal(BoardArgs.Flow, BoardArgs.FlowBar)
    Assert.Equal(BoardArgs.Flow, BoardArgs.FlowIcon)
    Assert.Equal(BoardArgs.Tool, BoardArgs.Normal)
    Assert.Equal(BoardArgs.FullScreen, BoardArgs.Desktop)
    Assert.Equal(BoardArgs.FullScreen, BoardArgs.Finish)
    Assert.Equal(SlideShowEndOperation.SaveAnnotation, SlideShowEndOperation.saveTheAnnotation)
  End Sub

  <Fact>
  Public Sub AppliedToolNamesAreToolTypes()
    For Each name In {ReginConst.DrawingToolMouse, ReginConst.DrawingToolBrush, ToolbarViewModel.RadiationTool, ToolbarViewModel.SelectedTool}
      Assert.True([Enum].IsDefined(GetType(ToolType), name), name)
    Next
  End Sub
End Class
