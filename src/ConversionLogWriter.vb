Option Explicit On
Imports System
''' <summary>
''' Instance members queue entries for the one section given to the constructor until
''' WriteErrors. Shared LogError members store each entry at once, with the section passed on
''' every call.
''' </summary>
Public Class ConversionLogWriter

	Private _LogEntries As List(Of ConversionStorage.Domain.ConversionLog)
	Private _ConversionSection As GlobalMethods.ConversionSections

	Public Sub New(ConversionSection As GlobalMethods.ConversionSections)
		_ConversionSection = ConversionSection
		_LogEntries = New List(Of ConversionStorage.Domain.ConversionLog)
	End Sub

	''' <summary>
	''' Queues an error to be logged in bulk.
	''' </summary>
	''' <param name="DocID">ID of the article that will logged.</param>
	''' <param name="DocNum">Datasource Document's Number.</param>
	''' <param name="Comment">Additional details can be entered here.</param>
	''' <param name="Type">Category of error.</param>
	''' <param name="Exception">Exception to be logged.</param>
	Public Sub LogError(DocID As Integer,
							DocNum As String,
							Comment As String,
							Type As String,
							Exception As String)
		LogError(DocID,
				 DocNum,
				 Comment,
				 Exception,
				 String.Empty,
				 String.Empty,
				 Type)
	End Sub

	''' <summary>
	''' Queues an error to be logged in bulk.
	''' </summary>
	''' <param name="DocID">ID of the article that will logged.</param>
	''' <param name="DocNum">Datasource Document's Number.</param>
	''' <param name="Comment">Additional details can be entered here.</param>
	''' <param name="Type">Category of error.</param>
	Public Sub LogError(DocID As Integer,
							DocNum As String,
							Comment As String,
							Type As String)
		LogError(DocID,
				 DocNum,
				 Comment,
				 String.Empty,
				 String.Empty,
				 String.Empty,
				 Type)
	End Sub

	''' <summary>
	''' Queues an error to be logged in bulk.
	''' </summary>
	''' <param name="DocID">ID of the article that will logged.</param>
	''' <param name="DocNum">Datasource Document's Number.</param>
	''' <param name="Comment">Additional details can be entered here.</param>
	''' <param name="OriginalValue">Original value from the source DB.</param>
	''' <param name="NewValue">Processed value.</param>
	''' <param name="Type">Category of error.</param>
	Public Sub LogError(DocID As Integer,
							DocNum As String,
							Comment As String,
							OriginalValue As String,
							NewValue As String,
							Type As String)
		LogError(DocID,
				 DocNum,
				 Comment,
				 String.Empty,
				 OriginalValue,
				 NewValue,
				 Type)
	End Sub

	''' <summary>
	''' Queues an error to be logged in bulk.
	''' </summary>
	''' <param name="DocID">ID of the article that will logged.</param>
	''' <param name="DocNum">Datasource Document's Number.</param>
	''' <param name="Comment">Additional details can be entered here.</param>
	''' <param name="Exception">Exception to be logged.</param>
	''' <param name="OriginalValue">Original value from the source DB.</param>
	''' <param name="NewValue">Processed value.</param>
	''' <param name="Type">Category of error.</param>
	Public Sub LogError(DocID As Integer,
							DocNum As String,
							Comment As String,
							Exception As String,
							OriginalValue As String,
							NewValue As String,
							Type As String)
		' The Comment text goes into InnerException, while the Comment column is always stored
		' empty. The section comes from the constructor, not from the caller.
		Dim Message As New ConversionStorage.Domain.ConversionLog() With
		{
			.DocID = DocID,
			.DocNumber = DocNum,
			 .Comment = "",
			.ConversionSection = _ConversionSection.ToString(),
			.Exception = Exception,
			.InnerException = Comment,
			.OriginalValue = OriginalValue,
			.NewValue = NewValue,
			.Type = Type
		}
		' Only queued here. Nothing reaches the database until WriteErrors.
		_LogEntries.Add(Message)
	End Sub

	''' <summary>
	''' Writes queued errors to the DB and clears the deck. Also updates missing article IDs.
	''' </summary>
	Public Sub WriteErrors(iDocID As Integer)
		' Entries queued before the document had an ID carry DocID 0 and receive iDocID here.
		' Entries with a nonzero DocID keep theirs. When iDocID is 0 or less, the zeros are
		' stored as they are.
		If _LogEntries.Count > 0 And iDocID > 0 Then
               For Each error_log In _LogEntries
                   If error_log.DocID = 0 Then
                       error_log.DocID = iDocID
                   End If
               Next
		End If
		' The store call is made even when the queue is empty. Clear runs after it, so if
		' storing throws, the entries stay queued for the next call.
		ConversionStorage.DataController.ConversionLogProvider.StoreConversionLogs(_LogEntries)
		_LogEntries.Clear()
	End Sub

	''' <summary>
	''' Directly stores an error.
	''' </summary>
	''' <param name="DocID">ID of the article that will logged.</param>
	''' <param name="DocNum">Datasource Document's Number.</param>
	''' <param name="ConversionSection">The conversion section that failed.</param>
	''' <param name="Comment">Additional details can be entered here.</param>
	''' <param name="NewValue">Processed value.</param>
	''' <param name="OriginalValue">Original value from the source DB.</param>
	''' <param name="Type">Category of error.</param>
	Public Shared Sub LogError(DocID As Integer,
							   DocNum As String,
							   ConversionSection As GlobalMethods.ConversionSections,
							   Comment As String,
							   Exception As String,
							   NewValue As String,
							   OriginalValue As String,
							   Type As String)
           ' Stored at once, with no queue. Comment again goes into InnerException and the
           ' Comment column is empty.
           Dim ConversionLog = New ConversionStorage.Domain.ConversionLog() With
		{
			.DocID = DocID,
			.DocNumber = DocNum,
			.ConversionSection = ConversionSection.ToString(),
			.Comment = "",
			.Exception = Exception,
			.InnerException = Comment,
			.NewValue = NewValue,
			.OriginalValue = OriginalValue,
			.Type = Type
		}
           ConversionStorage.DataController.ConversionLogProvider.StoreConversionLog(ConversionLog)
	End Sub

	''' <summary>
	''' Directly stores an error.
	''' </summary>
	''' <param name="DocID">ID of the article that will logged.</param>
	''' <param name="DocNum">Datasource Document's Number.</param>
	''' <param name="ConversionSection">The conversion section that failed.</param>
	''' <param name="Comment">Additional details can be entered here.</param>
	''' <param name="NewValue">Processed value.</param>
	''' <param name="OriginalValue">Original value from the source DB.</param>
	''' <param name="Type">Category of error.</param>
	Public Shared Sub LogError(DocID As Integer,
							   DocNum As String,
							   ConversionSection As GlobalMethods.ConversionSections,
							   Comment As String,
							   NewValue As String,
							   OriginalValue As String,
							   Type As String)
		' Exception text is left empty.
		LogError(DocID,
				DocNum,
				 ConversionSection,
				 Comment,
				 String.Empty,
				 NewValue,
				 OriginalValue,
				 Type)
	End Sub

	Public Shared Sub LogError(DocID As Integer,
							   DocNum As String,
							   ConversionSection As GlobalMethods.ConversionSections,
							   Comment As String,
							   Exception As Exception,
							   Type As String)
		' A Nothing exception is allowed and logs empty text. Only Message is kept: no stack
		' trace or inner exception.
		LogError(DocID,
				 DocNum,
				 ConversionSection,
				 Comment,
				 If(Exception IsNot Nothing, Exception.Message, String.Empty),
				 String.Empty,
				 String.Empty,
				 Type)
	End Sub

	Public Shared Sub LogException(ConversionSection As GlobalMethods.ConversionSections,
								 Comment As String,
								 Exception As Exception)
		' Logged against DocID 0 and DocNum "0" with type "EXCEPTION". Unlike the overload
		' above, Exception must not be Nothing, because Message is read directly.
		LogError(0,
				 "0",
				 ConversionSection,
				 Comment,
				 Exception.Message,
				 String.Empty,
				 String.Empty,
				 "EXCEPTION")
	End Sub

End Class
