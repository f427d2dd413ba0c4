namespace WeltaRia.BusinessLogic
{
   /// <summary>
   /// A message to display to Users about drawings after rendering
   /// </summary>
   public class DrawingStatusMessage
   {
      /// <param name="isComplete">Is this message telling us that something is complete</param>
      /// <param name="hasError">Does this message have an Error in it</param>
      public DrawingStatusMessage(bool isComplete, bool hasError, DrawingStatusMessageType messageType)
      {
         IsComplete = isComplete;
         HasError = hasError;
         MessageType = messageType;
      }

      /// <summary>
      /// Is complete message
      /// </summary>
      public bool IsComplete { get; set; }
      /// <summary>
      /// Does the message have an Error in it
      /// </summary>
      public bool HasError { get; set; }

      /// <summary>
      /// A message to show in the UI
      /// indicating what is happening in the rendering of the
      /// drawings.
      /// </summary>
      public string DrawingMessage
      {
         get
         {
            // Text is chosen from MessageType at each read, so when the list switches a stored
            // message to a Complete or Additional type, the shown text changes with no extra call.
            switch (MessageType)
            {
               case DrawingStatusMessageType.DimensionsAdditional:
                  return WeltaRia.BusinessLogic.Resources.Strings.DrawingMessageDimensionsAdditionalMessage;

               // The Complete and Additional types are set by DrawingStatusMessageList once the
               // base type has completed or repeated; callers normally pass only the base type.
               case DrawingStatusMessageType.DimensionsComplete:
                  return WeltaRia.BusinessLogic.Resources.Strings.DrawingMessageDimensionsComplete;

               case DrawingStatusMessageType.Dimensions:
                  return WeltaRia.BusinessLogic.Resources.Strings.DrawingMessageDimensionsInitialMessage;

               case DrawingStatusMessageType.ProductSelectionAdditional:
                  return WeltaRia.BusinessLogic.Resources.Strings.DrawingMessageProductSelectionAdditionalMessage;

               case DrawingStatusMessageType.ProductSelectionComplete:
                  return WeltaRia.BusinessLogic.Resources.Strings.DrawingMessageProductSelectionComplete;

               case DrawingStatusMessageType.ProductSelection:
                  return WeltaRia.BusinessLogic.Resources.Strings.DrawingMessageProductSelectionInitialMessage;
               // There is no Questions complete type, so a completed questions message keeps the
               // initial or additional text.
               case DrawingStatusMessageType.QuestionsAdditional:
                  return WeltaRia.BusinessLogic.Resources.Strings.DrawingMessageQuestionsAdditionalMessage;

               case DrawingStatusMessageType.Questions:
                  return WeltaRia.BusinessLogic.Resources.Strings.DrawingMessageQuestionsInitialMessage;
               case DrawingStatusMessageType.SpecialOrderCannotBeDisplayed:
                  return WeltaRia.BusinessLogic.Resources.Strings.DrawingMessageOverriddenDrawingCannotBeDisplayed;
            }
            // Any type not listed above, such as an added enum value, yields an empty string
            // rather than an error; add a case here with each new message type.
            return string.Empty;
         }
      }

      /// <summary>
      /// What type of Message is this
      /// </summary>
      public DrawingStatusMessageType MessageType { get; set; }

   }
}
