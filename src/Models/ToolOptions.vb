Imports WebAssetVault.Models

Namespace Models


''' <summary>
''' Stores reusable rename-rule parameters.
''' </summary>
Public Class RenameRuleOptions
    ''' <summary>
    ''' Gets or sets the search text.
    ''' </summary>
    Public Property SearchText As String = String.Empty

    ''' <summary>
    ''' Gets or sets the replace text.
    ''' </summary>
    Public Property ReplaceText As String = String.Empty

    ''' <summary>
    ''' Gets or sets whether case ignoring is enabled.
    ''' </summary>
    Public Property IgnoreCase As Boolean = True

    ''' <summary>
    ''' Gets or sets whether spaces are replaced with hyphens.
    ''' </summary>
    Public Property ReplaceSpaceWithHyphen As Boolean = False

    ''' <summary>
    ''' Gets or sets whether consecutive hyphens are collapsed.
    ''' </summary>
    Public Property CollapseHyphens As Boolean = False

    ''' <summary>
    ''' Gets or sets whether file names should be lower case.
    ''' </summary>
    Public Property ToLowerCase As Boolean = False

    ''' <summary>
    ''' Gets or sets whether full-width alphanumeric characters should be normalized.
    ''' </summary>
    Public Property NormalizeFullWidthAlnum As Boolean = False

    ''' <summary>
    ''' Gets or sets the inserted prefix text.
    ''' </summary>
    Public Property Prefix As String = String.Empty

    ''' <summary>
    ''' Gets or sets the inserted suffix text.
    ''' </summary>
    Public Property Suffix As String = String.Empty

    ''' <summary>
    ''' Gets or sets whether sequence numbers are enabled.
    ''' </summary>
    Public Property EnableSequence As Boolean = False

    ''' <summary>
    ''' Gets or sets the sequence position.
    ''' </summary>
    Public Property SequencePosition As SequencePosition = SequencePosition.Suffix

    ''' <summary>
    ''' Gets or sets the starting sequence value.
    ''' </summary>
    Public Property StartNumber As Integer = 1

    ''' <summary>
    ''' Gets or sets the sequence increment step.
    ''' </summary>
    Public Property StepNumber As Integer = 1

    ''' <summary>
    ''' Gets or sets the zero-pad digit count.
    ''' </summary>
    Public Property ZeroPadDigits As Integer = 2

    ''' <summary>
    ''' Gets or sets the sequence separator.
    ''' </summary>
    Public Property SequenceSeparator As String = "-"

    ''' <summary>
    ''' Gets or sets the sort order.
    ''' </summary>
    Public Property SortOrder As RenameSortOrder = RenameSortOrder.CurrentOrder

    ''' <summary>
    ''' Gets or sets whether duplicate candidates are auto-resolved.
    ''' </summary>
    Public Property AutoResolveConflicts As Boolean = True

    ''' <summary>
    ''' Creates a shallow copy of the current options.
    ''' </summary>
    ''' <returns>The cloned instance.</returns>
    Public Function Clone() As RenameRuleOptions
        ' Every property is copied individually, so a property added to this class must also be
        ' added here. Otherwise the clone silently gets the default value. The string properties
        ' share references with the source, which is harmless because strings are immutable.
        Return New RenameRuleOptions() With {
            .SearchText = Me.SearchText,
            .ReplaceText = Me.ReplaceText,
            .IgnoreCase = Me.IgnoreCase,
            .ReplaceSpaceWithHyphen = Me.ReplaceSpaceWithHyphen,
            .CollapseHyphens = Me.CollapseHyphens,
            .ToLowerCase = Me.ToLowerCase,
            .NormalizeFullWidthAlnum = Me.NormalizeFullWidthAlnum,
            .Prefix = Me.Prefix,
            .Suffix = Me.Suffix,
            .EnableSequence = Me.EnableSequence,
            .SequencePosition = Me.SequencePosition,
            .StartNumber = Me.StartNumber,
            .StepNumber = Me.StepNumber,
            .ZeroPadDigits = Me.ZeroPadDigits,
            .SequenceSeparator = Me.SequenceSeparator,
            .SortOrder = Me.SortOrder,
            .AutoResolveConflicts = Me.AutoResolveConflicts
        }
    End Function
End Class

''' <summary>
''' Represents one renamed item in preview form.
''' </summary>
Public Class RenamePreviewItem
    ''' <summary>
    ''' Gets or sets the original project order.
    ''' </summary>
    Public Property OrderIndex As Integer

    ''' <summary>
    ''' Gets or sets the original full path.
    ''' </summary>
    Public Property OriginalPath As String = String.Empty

    ''' <summary>
    ''' Gets or sets the directory path.
    ''' </summary>
    Public Property DirectoryPath As String = String.Empty

    ''' <summary>
    ''' Gets or sets the original file name.
    ''' </summary>
    Public Property OriginalFileName As String = String.Empty

    ''' <summary>
    ''' Gets or sets the calculated new file name.
    ''' </summary>
    Public Property NewFileName As String = String.Empty

    ''' <summary>
    ''' Gets or sets the calculated new full path.
    ''' </summary>
    Public Property NewPath As String = String.Empty

    ''' <summary>
    ''' Gets or sets the last write time in UTC.
    ''' </summary>
    Public Property LastWriteTimeUtc As Date

    ''' <summary>
    ''' Gets or sets the calculated status.
    ''' </summary>
    Public Property Status As RenameItemStatus = RenameItemStatus.Unchanged

    ''' <summary>
    ''' Gets or sets the optional status message.
    ''' </summary>
    Public Property Message As String = String.Empty

    ''' <summary>
    ''' Gets the localized status text.
    ''' </summary>
    Public ReadOnly Property StatusText As String
        Get
            ' Unchanged and any status value not listed here fall through to the final default
            ' text. A new RenameItemStatus member needs its own case, or it will display as
            ' unchanged.
            Select Case Status
                Case RenameItemStatus.Ready
                    Return "変更予定"
                Case RenameItemStatus.AutoResolvedConflict
                    Return "重複自動回避"
                Case RenameItemStatus.Error
                    Return "エラー"
            End Select
            Return "変更なし"
        End Get
    End Property

    ''' <summary>
    ''' Gets whether the item changes on disk.
    ''' </summary>
    Public ReadOnly Property IsChanged As Boolean
        Get
            ' The comparison is ordinal, so a case-only rename such as "Logo.PNG" to "logo.png"
            ' from ToLowerCase counts as a change. Only the file names are compared, and Status is
            ' not consulted, so an item can report IsChanged while its Status is Error.
            Return Not String.Equals(OriginalFileName, NewFileName, StringComparison.Ordinal)
        End Get
    End Property
End Class

''' <summary>
''' Stores one rename mapping pair used by undo history.
''' </summary>
Public Class RenamePair
    ''' <summary>
    ''' Gets or sets the path before rename.
    ''' </summary>
    Public Property OldPath As String = String.Empty

    ''' <summary>
    ''' Gets or sets the path after rename.
    ''' </summary>
    Public Property NewPath As String = String.Empty
End Class

''' <summary>
''' Stores one successful rename transaction for undo support.
''' </summary>
Public Class RenameTransaction
    ''' <summary>
    ''' Gets or sets the transaction identifier.
    ''' </summary>
    Public Property TransactionId As String = Guid.NewGuid().ToString("N")

    ''' <summary>
    ''' Gets or sets the executed local time.
    ''' </summary>
    Public Property ExecutedAtLocal As Date = Date.Now

    ''' <summary>
    ''' Gets or sets the operator-friendly description.
    ''' </summary>
    Public Property Description As String = String.Empty

    ''' <summary>
    ''' Gets or sets the successfully executed rename pairs.
    ''' </summary>
    Public Property Pairs As New List(Of RenamePair)()
End Class

''' <summary>
''' Represents the execution result of a rename request.
''' </summary>
Public Class RenameExecutionResult
    ''' <summary>
    ''' Gets or sets whether execution completed successfully.
    ''' </summary>
    Public Property Success As Boolean

    ''' <summary>
    ''' Gets or sets the renamed file count.
    ''' </summary>
    Public Property RenamedCount As Integer

    ''' <summary>
    ''' Gets or sets the skipped file count.
    ''' </summary>
    Public Property SkippedCount As Integer

    ''' <summary>
    ''' Gets or sets whether execution was canceled.
    ''' </summary>
    Public Property WasCanceled As Boolean

    ''' <summary>
    ''' Gets or sets the error message.
    ''' </summary>
    Public Property ErrorMessage As String = String.Empty

    ''' <summary>
    ''' Gets or sets the undo transaction.
    ''' </summary>
    Public Property Transaction As RenameTransaction
End Class

''' <summary>
''' Stores persisted export settings for WebP output.
''' </summary>
Public Class WebpExportOptions
    ''' <summary>
    ''' Gets or sets the WebP quality.
    ''' </summary>
    Public Property Quality As Integer = 82

    ''' <summary>
    ''' Gets or sets whether lossless output is enabled.
    ''' </summary>
    Public Property Lossless As Boolean = False

    ''' <summary>
    ''' Gets or sets whether resize is enabled.
    ''' </summary>
    Public Property EnableResize As Boolean = False

    ''' <summary>
    ''' Gets or sets the maximum width.
    ''' </summary>
    Public Property MaxWidth As Integer = 1600

    ''' <summary>
    ''' Gets or sets the maximum height.
    ''' </summary>
    Public Property MaxHeight As Integer = 1600

    ''' <summary>
    ''' Gets or sets the SVG fallback maximum render side.
    ''' </summary>
    Public Property SvgRenderMaxSide As Integer = 1200

    ''' <summary>
    ''' Gets or sets whether the source directory is used for output.
    ''' </summary>
    Public Property UseSourceDirectory As Boolean = True

    ''' <summary>
    ''' Gets or sets the explicit output directory.
    ''' </summary>
    Public Property OutputDirectory As String = String.Empty

    ''' <summary>
    ''' Gets or sets the conflict action.
    ''' </summary>
    Public Property ConflictAction As WebpConflictAction = WebpConflictAction.AutoNumber

    ''' <summary>
    ''' Creates a shallow copy of the current options.
    ''' </summary>
    ''' <returns>The cloned instance.</returns>
    Public Function Clone() As WebpExportOptions
        ' Every property is copied individually, so a property added to this class must also be
        ' added here. Otherwise the clone silently gets its default value, such as Quality 82 or
        ' MaxWidth 1600.
        Return New WebpExportOptions() With {
            .Quality = Me.Quality,
            .Lossless = Me.Lossless,
            .EnableResize = Me.EnableResize,
            .MaxWidth = Me.MaxWidth,
            .MaxHeight = Me.MaxHeight,
            .SvgRenderMaxSide = Me.SvgRenderMaxSide,
            .UseSourceDirectory = Me.UseSourceDirectory,
            .OutputDirectory = Me.OutputDirectory,
            .ConflictAction = Me.ConflictAction
        }
    End Function
End Class

''' <summary>
''' Represents the result of a WebP export run.
''' </summary>
Public Class WebpExportSummary
    ''' <summary>
    ''' Gets or sets the total number of processed files.
    ''' </summary>
    Public Property TotalCount As Integer

    ''' <summary>
    ''' Gets or sets the successful count.
    ''' </summary>
    Public Property SucceededCount As Integer

    ''' <summary>
    ''' Gets or sets the skipped count.
    ''' </summary>
    Public Property SkippedCount As Integer

    ''' <summary>
    ''' Gets or sets the failed count.
    ''' </summary>
    Public Property FailedCount As Integer

    ''' <summary>
    ''' Gets or sets whether the operation was canceled.
    ''' </summary>
    Public Property WasCanceled As Boolean

    ''' <summary>
    ''' Gets or sets the total source byte count.
    ''' </summary>
    Public Property TotalSourceBytes As Long

    ''' <summary>
    ''' Gets or sets the total output byte count.
    ''' </summary>
    Public Property TotalOutputBytes As Long

    ''' <summary>
    ''' Gets or sets the generated output paths.
    ''' </summary>
    Public Property OutputPaths As New List(Of String)()

    ''' <summary>
    ''' Gets or sets the collected error messages.
    ''' </summary>
    Public Property ErrorMessages As New List(Of String)()
End Class

''' <summary>
''' Represents progress information shared by background operations.
''' </summary>
Public Class OperationProgressInfo
    ''' <summary>
    ''' Gets or sets the processed item count.
    ''' </summary>
    Public Property CompletedCount As Integer

    ''' <summary>
    ''' Gets or sets the total item count.
    ''' </summary>
    Public Property TotalCount As Integer

    ''' <summary>
    ''' Gets or sets the current item name.
    ''' </summary>
    Public Property CurrentItemName As String = String.Empty

    ''' <summary>
    ''' Gets or sets the progress message.
    ''' </summary>
    Public Property Message As String = String.Empty

    ''' <summary>
    ''' Gets the progress percentage.
    ''' </summary>
    Public ReadOnly Property Percentage As Integer
        Get
            ' A zero total would make the division yield NaN or Infinity, and CInt throws
            ' OverflowException on those, so an empty or unset total reports 0 instead.
            If TotalCount <= 0 Then
                Return 0
            End If

            ' Multiplying by 100.0R makes the division Double arithmetic. This avoids Integer
            ' overflow in CompletedCount * 100 and the truncation of integer division. CInt rounds
            ' half to even: 2 of 3 gives 66.67 and returns 67, while 1 of 8 gives 12.5 and returns
            ' 12.
            Dim percent As Integer = CInt((CompletedCount * 100.0R) / TotalCount)
            ' A negative CompletedCount would produce a negative percentage, so the lower bound is
            ' clamped to 0.
            If percent < 0 Then
                Return 0
            End If

            ' CompletedCount is not bounded by TotalCount. For example, 5 of 4 gives 125, which is
            ' capped to 100 so a progress bar never receives an out-of-range value.
            If percent > 100 Then
                Return 100
            End If

            Return percent
        End Get
    End Property
End Class

End Namespace
