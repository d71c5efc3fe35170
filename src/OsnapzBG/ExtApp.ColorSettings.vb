Namespace OsnapzBG
Partial Public Class ExtApp

    ''' <summary>
    ''' Color values for drawing-window elements, filled as one unit by
    ''' NativeColors.GetCurrentColorsEx3 together with the three structures below, and applied back
    ''' with SetCurrentColorsEx3. Dim declares a public member in a Structure, and the reflection in
    ''' updatecolors and SetOsnapzColors lists only public instance fields. A Private field here
    ''' would never be saved or restored.
    ''' </summary>
    Public Structure AcColorSettings

        ''' <summary>
        ''' Each field name becomes a registry value name: its prefix is cut by the GetString29 or
        ''' GetString30 pattern and the set number is appended. For a name that takes the
        ''' two-character cut, dwModelCrossHairColor is stored for set 1 as ModelCrossHairColor1.
        ''' Renaming a field leaves values already saved under the old name unread.
        ''' </summary>
        Dim dwGfxModelBkColor As UInteger '// Model background color
        Dim dwGfxLayoutBkColor As UInteger '// Layout background color
        Dim dwPaperBkColor As UInteger '// Layout background paper color
        Dim dwParallelBkColor As UInteger '// Viewports with a parallel background color
        Dim dwBEditBkColor As UInteger '// Block editor background color
        Dim dwCmdLineBkColor As UInteger '// Command line background color
        Dim dwPlotPrevBkColor As UInteger '// Plot preview background color
        Dim dwSkyGradientZenithColor As UInteger '// Shade of sky from zenith
        Dim dwSkyGradientHorizonColor As UInteger '// Shade of sky from the horizon
        Dim dwGroundGradientOriginColor As UInteger '// Color of the origin from horizon
        Dim dwGroundGradientHorizonColor As UInteger '// Color of the horizon from the origin
        Dim dwEarthGradientAzimuthColor As UInteger '// Color of the line of azimuth
        Dim dwEarthGradientHorizonColor As UInteger '// Color of the horizon of the Earth
        Dim dwModelCrossHairColor As UInteger '// Model crosshairs color
        Dim dwLayoutCrossHairColor As UInteger '// Layout crosshairs color
        Dim dwParallelCrossHairColor As UInteger '// Viewport with parallel proj crosshair color
        Dim dwPerspectiveCrossHairColor As UInteger '// Perspective projection crosshair color
        Dim dwBEditCrossHairColor As UInteger '// In-place editor crosshair color
        Dim dwParallelGridMajorLines As UInteger '// Parallel projection major grid lines
        Dim dwPerspectiveGridMajorLines As UInteger '// Perspective projection major grid lines
        Dim dwParallelGridMinorLines As UInteger '// Parallel projection minor grid lines
        Dim dwPerspectiveGridMinorLines As UInteger '// Perspective projection minor grid lines
        Dim dwParallelGridAxisLines As UInteger '// Parallel projection axis grid lines
        Dim dwPerspectiveGridAxisLines As UInteger '// Perspective projection axis grid lines
        Dim dwTextForeColor As UInteger '// Command Line text color
        Dim dwTextBkColor As UInteger '// Command Line text bk color
        Dim dwCmdLineForeColor As UInteger '// Command window font color
        Dim dwCmdLineTempPromptBkColor As UInteger '// Command line temp prompt text color
        Dim dwCmdLineTempPromptTextColor As UInteger '// Command line temp prompt background color
        Dim dwCmdLineCmdOptKeywordColor As UInteger '// Command line keyword background color
        Dim dwCmdLineCmdOptBkColor As UInteger '// The command line's secondary window to display options (list view) back

        Dim dwCmdLineCmdOptHighlightedColor As UInteger
        Dim dwAutoTrackingVecColor As UInteger '// color of the tracker
        Dim dwLayoutATrackVecColor As UInteger
        Dim dwParallelATrackVecColor As UInteger
        Dim dwPerspectiveATrackVecColor As UInteger
        Dim dwBEditATrackVecColor As UInteger

        '// initialize data member ASnapMarkerColor
        Dim dwModelASnapMarkerColor As UInteger
        Dim dwLayoutASnapMarkerColor As UInteger
        Dim dwParallelASnapMarkerColor As UInteger
        Dim dwPerspectiveASnapMarkerColor As UInteger
        Dim dwBEditASnapMarkerColor As UInteger

        '// initialize data member DftingTooltipColor
        Dim dwModelDftingTooltipColor As UInteger
        Dim dwLayoutDftingTooltipColor As UInteger
        Dim dwParallelDftingTooltipColor As UInteger
        Dim dwPerspectiveDftingTooltipColor As UInteger
        Dim dwBEditDftingTooltipColor As UInteger

        '// initialize data member DftingTooltipBkColor
        Dim dwModelDftingTooltipBkColor As UInteger
        Dim dwLayoutDftingTooltipBkColor As UInteger
        Dim dwParallelDftingTooltipBkColor As UInteger
        Dim dwPerspectiveDftingTooltipBkColor As UInteger
        Dim dwBEditDftingTooltipBkColor As UInteger

        '// initialize data member LightGlyphColor
        Dim dwModelLightGlyphs As UInteger
        Dim dwLayoutLightGlyphs As UInteger
        Dim dwParallelLightGlyphs As UInteger
        Dim dwPerspectiveLightGlyphs As UInteger
        Dim dwBEditLightGlyphs As UInteger

        '// initialize data member LightHotspotColor
        Dim dwModelLightHotspot As UInteger
        Dim dwLayoutLightHotspot As UInteger
        Dim dwParallelLightHotspot As UInteger
        Dim dwPerspectiveLightHotspot As UInteger
        Dim dwBEditLightHotspot As UInteger

        '// initialize data member LightFalloffColor
        Dim dwModelLightFalloff As UInteger
        Dim dwLayoutLightFalloff As UInteger
        Dim dwParallelLightFalloff As UInteger
        Dim dwPerspectiveLightFalloff As UInteger
        Dim dwBEditLightFalloff As UInteger

        '// initialize data member LightStartLimitColor
        Dim dwModelLightStartLimit As UInteger
        Dim dwLayoutLightStartLimit As UInteger
        Dim dwParallelLightStartLimit As UInteger
        Dim dwPerspectiveLightStartLimit As UInteger
        Dim dwBEditLightStartLimit As UInteger

        '// initialize data member LightEndLimitColor
        Dim dwModelLightEndLimit As UInteger
        Dim dwLayoutLightEndLimit As UInteger
        Dim dwParallelLightEndLimit As UInteger
        Dim dwPerspectiveLightEndLimit As UInteger
        Dim dwBEditLightEndLimit As UInteger

        '// initialize data member CameraGlyphColor
        Dim dwModelCameraGlyphs As UInteger
        Dim dwLayoutCameraGlyphs As UInteger
        Dim dwParallelCameraGlyphs As UInteger
        Dim dwPerspectiveCameraGlyphs As UInteger

        '// initialize data member CameraFrustrumColor
        Dim dwModelCameraFrustrum As UInteger
        Dim dwLayoutCameraFrustrum As UInteger
        Dim dwParallelCameraFrustrum As UInteger
        Dim dwPerspectiveCameraFrustrum As UInteger

        '// initialize data member CameraClippingColor
        Dim dwModelCameraClipping As UInteger
        Dim dwLayoutCameraClipping As UInteger
        Dim dwParallelCameraClipping As UInteger
        Dim dwPerspectiveCameraClipping As UInteger
        ''' <summary>
        ''' An Integer field is handled as Integer only when its cut name passes the GetString38
        ''' test; every other field is read with CUInt and written back as UInteger. A field whose
        ''' declared type disagrees with that test makes FieldInfo.SetValue reject the boxed value,
        ''' because the value must match the field type.
        ''' </summary>
        Dim nModelCrosshairUseTintXYZ As Integer
        Dim nLayoutCrosshairUseTintXYZ As Integer
        Dim nParallelCrosshairUseTintXYZ As Integer
        Dim nPerspectiveCrosshairUseTintXYZ As Integer
        Dim nBEditCrossHairUseTintXYZ As Integer

        Dim nModelATrackVecUseTintXYZ As Integer
        Dim nLayoutATrackVecUseTintXYZ As Integer
        Dim nParallelATrackVecUseTintXYZ As Integer
        Dim nPerspectiveATrackVecUseTintXYZ As Integer
        Dim nBEditATrackVecUseTintXYZ As Integer

        Dim nModelDftingTooltipBkUseTintXYZ As Integer
        Dim nLayoutDftingTooltipBkUseTintXYZ As Integer
        Dim nParallelDftingTooltipBkUseTintXYZ As Integer
        Dim nPerspectiveDftingTooltipBkUseTintXYZ As Integer
        Dim nBEditDftingTooltipBkUseTintXYZ As Integer

        ''' <summary>
        ''' Same rule as the Integer fields above: the Integer type and a name that passes the
        ''' GetString38 test go together.
        ''' </summary>
        Dim nParallelGridMajorLineTintXYZ As Integer
        Dim nPerspectiveGridMajorLineTintXYZ As Integer
        Dim nParallelGridMinorLineTintXYZ As Integer
        Dim nPerspectiveGridMinorLineTintXYZ As Integer
        Dim nParallelGridAxisLineTintXYZ As Integer
        Dim nPerspectiveGridAxisLineTintXYZ As Integer

    End Structure

    ''' <summary>
    ''' Its fields are scanned only when ColorSchemeDetector.A returns True. Otherwise updatecolors
    ''' and SetOsnapzColors replace its field list with an empty array, and the same holds for
    ''' AcColorSettingsEx2 and AcColorSettingsEx3.
    ''' </summary>
    Public Structure AcColorSettingsEx

        ''' <summary>
        ''' All four structures share one registry key and one value namespace. No cut field name
        ''' may repeat across them, or both fields would read and write the same registry value.
        ''' </summary>
        Dim dwModelLightWeb As UInteger
        Dim dwLayoutLightWeb As UInteger
        Dim dwParallelLightWeb As UInteger
        Dim dwPerspectiveLightWeb As UInteger
        Dim dwBEditLightWeb As UInteger

        '// initialize data member LightWebMissingFileColor
        Dim dwModelLightWebMissingFile As UInteger
        Dim dwLayoutLightWebMissingFile As UInteger
        Dim dwParallelLightWebMissingFile As UInteger
        Dim dwPerspectiveLightWebMissingFile As UInteger
        Dim dwBEditLightWebMissingFile As UInteger

        '// initialize data member LightWebShapeColor
        Dim dwModelLightWebShape As UInteger
        Dim dwLayoutLightWebShape As UInteger
        Dim dwParallelLightWebShape As UInteger
        Dim dwPerspectiveLightWebShape As UInteger
        Dim dwBEditLightWebShape As UInteger

        '// initialize data member LightWebLuxAtDistColor
        Dim dwModelLightWebLuxAtDist As UInteger
        Dim dwLayoutLightWebLuxAtDist As UInteger
        Dim dwParallelLightWebLuxAtDist As UInteger
        Dim dwPerspectiveLightWebLuxAtDist As UInteger
        Dim dwBEditLightWebLuxAtDist As UInteger
        '//-----------  BEGIN Parametric Color Settings ----------------


        Dim dwBEditUnconstrainedColor As UInteger
        Dim dwBEditPartiallyConstrainedColor As UInteger
        Dim dwBEditFullyConstrainedColor As UInteger
        Dim dwBEditOverConstrainedColor As UInteger

        '//-----------  END Parametric Color Settings ----------------
    End Structure

    ''' <summary>
    ''' Adding a public field to any of these structures is enough for it to be saved and restored
    ''' in the branch where all four are scanned; no name list has to change.
    ''' </summary>
    Public Structure AcColorSettingsEx2
        Dim dw2DModelGridMajorLines As UInteger '// 2D Model neutral grid major lines color
        Dim dwLayoutGridMajorLines As UInteger '// Layout neutral grid major lines color
        Dim dwBEditGridMajorLines As UInteger '// Block Editor neutral grid major lines color
        Dim dw2DModelGridMinorLines As UInteger '// 2D Model neutral grid minor lines color
        Dim dwLayoutGridMinorLines As UInteger '// Layout neutral grid minor lines color
        Dim dwBEditGridMinorLines As UInteger '// Block Editor neutral grid minor lines color
        Dim dw2DModelGridAxisLines As UInteger '// 2D Model neutral grid axis lines color
        Dim dwLayoutGridAxisLines As UInteger '// Layout neutral grid axis lines color
        Dim dwBEditGridAxisLines As UInteger '// Block Editor neutral grid axis lines color
        Dim dwModelDynamicDimensionLineColor As UInteger '// Model dynamic dimensioning line color
        Dim dwLayoutDynamicDimensionLineColor As UInteger '// Layout dynamic dimensioning line color
        Dim dwParallelDynamicDimensionLineColor As UInteger '// Parallel viewport dynamic dimensioning line color
        Dim dwPerspectiveDynamicDimensionLineColor As UInteger '// Perspective viewport dynamic dimensioning line color
        Dim dwBEditDynamicDimensionLineColor As UInteger '// Block Editor dynamic dimensioning line color

        '// initialize data member 2DModelDftingTooltipContourColor
        Dim dwModelDftingTooltipContourColor As UInteger '// Model contour color for drafting tooltips
        '// initialize data member LayoutDftingTooltipContourColor
        Dim dwLayoutDftingTooltipContourColor As UInteger '// Layout contour color for drafting tooltips
        '// initialize data member ParallelDftingTooltipContourColor
        Dim dwParallelDftingTooltipContourColor As UInteger '// Parallel viewport contour color for drafting tooltips
        '// initialize data member PerspectiveDftingTooltipContourColor
        Dim dwPerspectiveDftingTooltipContourColor As UInteger '// Perspective viewport contour color for drafting tooltips
        '// initialize data member BEditDftingTooltipContourColor
        Dim dwBEditDftingTooltipContourColor As UInteger '// Block Editor contour color for drafting tooltips
        '// initialize data member n2DModelGridMajorLineTintXYZ
        Dim n2DModelGridMajorLineTintXYZ As Integer '// Model neutral grid major lines tint color
        '// initialize data member nLayoutGridMajorLineTintXYZ
        Dim nLayoutGridMajorLineTintXYZ As Integer '// Layout neutral grid major lines tint color
        '// initialize data member nBEditGridMajorLineTintXYZ
        Dim nBEditGridMajorLineTintXYZ As Integer '// Block Editor neutral grid major lines tint color
        '// initialize data member n2DModelGridMinorLineTintXYZ
        Dim n2DModelGridMinorLineTintXYZ As Integer '// Model neutral grid minor lines tint color
        '// initialize data member nLayoutGridMinorLineTintXYZ
        Dim nLayoutGridMinorLineTintXYZ As Integer '// Layout neutral grid minor lines tint color
        '// initialize data member nBEditGridMinorLineTintXYZ
        Dim nBEditGridMinorLineTintXYZ As Integer '// Block Editor neutral grid minor lines tint color
        '// initialize data member n2DModelGridAxisLineTintXYZ
        Dim n2DModelGridAxisLineTintXYZ As Integer '// Model neutral grid axis lines tint color
        '// initialize data member nLayoutGridAxisLineTintXYZ
        Dim nLayoutGridAxisLineTintXYZ As Integer '// Layout neutral grid axis lines tint color
        '// initialize data member nBEditGridAxisLineTintXYZ
        Dim nBEditGridAxisLineTintXYZ As Integer '// Block Editor neutral grid axis lines tint color
        '// initialize data member dwControlVerticesHullColor
        Dim dwControlVerticesHullColor As UInteger '// Control vertices hull line color
    End Structure

    ''' <summary>
    ''' Last of the four structures. Its place in the {m1, m2, m3, m4} array gives index 3, which
    ''' selects c4 in the Else branches of the copy loops.
    ''' </summary>
    Public Structure AcColorSettingsEx3
        Dim dwModel3dASnapMarkerColor As UInteger '// 3D snap marker color in model space (ADUI)
        Dim dwLayout3dASnapMarkerColor As UInteger '// 3D snap marker color in layout mode (ADUI)
        Dim dwParallel3dASnapMarkerColor As UInteger '// 3D snap marker color in parallel viewport (ADUI)
        Dim dwPerspective3dASnapMarkerColor As UInteger '// 3D snap marker color in perspective viewport (ADUI)
        Dim dwBEdit3dASnapMarkerColor As UInteger '// 3D snap marker color in BEdit mode (ADUI)
        Dim dw2DModelVportControl As UInteger '// adaptive degradation vport control cube color (ADUI)
        Dim dwParallelVportControl As UInteger '// parallel vport control cube color (ADUI)
        Dim dwPerspectiveVportControl As UInteger '// perspective vport control cube color (ADUI)
    End Structure
End Class
End Namespace
