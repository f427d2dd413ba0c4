Option Explicit On
Option Strict On

Namespace PkGeometry

    ''' <summary>
    ''' Exception used by the ParadigmClipperError class.
    ''' </summary>
    Public Class ParadigmClipperException
        Inherits Exception

#Region " Private Fields "
        ''' <summary>
        ''' The error is set once in the constructor, so catch blocks can tell which error caused
        ''' the exception.
        ''' </summary>
        Private _clipperError As ParadigmClipperError
#End Region

#Region " Constructors "

        ''' <summary>
        ''' Initializes the ParadigmClipperException class with the given error.
        ''' </summary>
        ''' <param name="cliperError">The ParadigmClipperError instance.</param>
        Public Sub New(ByVal cliperError As ParadigmClipperError)
            ' The error's plain Message becomes the exception text.
            MyBase.New(cliperError.Message)
            _clipperError = cliperError
        End Sub

        ''' <summary>
        ''' Initializes the ParadigmClipperException class with the given error and 
        ''' messageParts.
        ''' </summary>
        ''' <param name="cliperError">The ParadigmClipperError instance</param>
        ''' <param name="messageParts">The message parts to combine with the 
        ''' ParadigmClipperError.ExceptionMessageFormat value.</param>
        ''' <remarks>Used to create the exception thrown for more advanced error 
        ''' messages.</remarks>
        Public Sub New(ByVal cliperError As ParadigmClipperError, ByVal ParamArray _
            messageParts As String())
            ' The text is built from ExceptionMessageFormat only, and the error's plain Message is
            ' not included.
            MyBase.New(String.Format(cliperError.ExceptionMessageFormat, messageParts))
            _clipperError = cliperError
        End Sub

#End Region

#Region " Public Properties "

        Public ReadOnly Property ClipperError() As ParadigmClipperError
            <System.Diagnostics.DebuggerStepThrough()> _
            Get
                Return _clipperError
            End Get
        End Property

#End Region

    End Class

End Namespace
