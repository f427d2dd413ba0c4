using System;

namespace WeltaRia
{
	/// <summary>
	/// Pairs one layout question with its answer; deriving from MarshalByRefObject lets instances
	/// be used across application domains by reference.
	/// </summary>
	public class UpdateLayoutQuestion : MarshalByRefObject
	{
		private Question m_oQuestion;
		private Answer m_oAnswer;
		//----------------------------------------   CONSTRUCTOR
		/// <summary>
		/// Basic Constructor
		/// </summary>
		public UpdateLayoutQuestion()
		{
			m_oQuestion = new Question();
			m_oAnswer = new Answer();
		}

		/// <summary>
		/// Construct an UpdateLayoutQuestion with the specified Question and
		/// Answer objects.
		/// </summary>
		/// <param name="question">Question to be put into the UpdateLayoutQuestion instance.</param>
		/// <param name="answer">Answer to be put into the UpdateLayoutQuestion instance.</param>
		public UpdateLayoutQuestion(Question question, Answer answer)
		{
			// Stores the given objects as they are, so either may be null and Clone would then
			// throw.
			this.m_oQuestion = question;
			this.m_oAnswer = answer;
		}
		#region Properties
		/// <summary>
		/// Gets or sets the Question object.
		/// </summary>
		public Question Question
		{
			get { return m_oQuestion; }
			set { m_oQuestion = value; }
		}

		/// <summary>
		/// Gets or sets the Answer object.
		/// </summary>
		public Answer Answer
		{
			get { return m_oAnswer; }
			set { m_oAnswer = value; }
		}

		#endregion Properties
		/// <summary>
		/// Clones the current UpdateLayoutQuestion instance.
		/// </summary>
		/// <returns>Returns a copy of the UpdateLayoutQuestion instance.</returns>
		public object Clone()
		{
			return new UpdateLayoutQuestion() { Question = (Question)Question.Clone(), Answer = (Answer)Answer.Clone() };
		}
	}
}
