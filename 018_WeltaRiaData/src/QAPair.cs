/*
 * Represents a chosen answer as a question ID and answer ID pair, with optional backend names,
 * orders and a question level, and QAPairList collects such pairs. The FindInList overloads
 * resolve a pair down a group, question and answer hierarchy. Each step looks up by backend name
 * when one is known, otherwise by ID, and then caches the name found. The availability, visibility
 * and selection checks all build on that lookup and add rules on question and answer state.
 */
using System;
using System.Collections.Generic;

namespace WeltaRia.Data
{
  public class QAPairList : List<QAPair>
  {
    public QAPairList() : base() {}
    public QAPairList(int capacity) : base(capacity) { }
    public QAPairList(IEnumerable<QAPair> collection) : base(collection) { }

    /// <summary>
    /// Linear scan; answers true for the first pair whose question ID matches, ignoring answer ID.
    /// </summary>
    public bool ContainsQuestionID(Guid id)
    {
      foreach (QAPair pair in this)
      {
        if (pair.QuestionID == id)
        {
          return true;
        }
      }

      return false;
    }
  }

  public class QAPair
  {
    /// <summary>
    /// Cached hash; 0 means not yet computed.
    /// </summary>
    private Int32 m_iHashCode;

    public Guid GroupID { get; set; }
    /// <summary>
    /// Both IDs are set only by the constructor, which keeps the cached hash and equality stable.
    /// </summary>
    public Guid QuestionID { get; private set; }
    public Guid AnswerID { get; private set; }
    
    public String GroupBackendName { get; set; }
    public String QuestionBackendName { get; set; }
    public String AnswerBackendName { get; set; }
    
    public Int32 GroupOrder { get; set; }
    public Int32 QuestionOrder { get; set; }

    public QAPairQuestionLevel QuestionLevel { get; set; }

    public QAPair(Guid questionID, Guid answerID)
    {
      QuestionID = questionID;
      AnswerID = answerID;
      // Orders default to Int32.MaxValue so an unresolved pair sorts last.
      GroupOrder = Int32.MaxValue;
      QuestionOrder = Int32.MaxValue;
    }

    public override bool Equals(object obj)
    {
      QAPair other = obj as QAPair;
      if (other == null)
      {
        // Non-QAPair arguments, including null, fall back to the base comparison.
        return base.Equals(obj);
      }

      // Group, names, orders and level play no part in equality.
      return other.AnswerID == this.AnswerID && other.QuestionID == this.QuestionID;
    }

    public override int GetHashCode()
    {
      if (m_iHashCode == 0)
      {
        // Hashes the concatenated ID text, matching the two fields Equals compares.
        m_iHashCode = (AnswerID.ToString() + QuestionID.ToString()).GetHashCode();
      }

      return m_iHashCode;
    }

    /// <summary>
    /// The first ID-based success writes the group's backend name and order into this pair. Later
    /// calls look up by name, and so does any pair that was built with names, such as the grille
    /// pairs.
    /// </summary>
    public bool FindInList(QuestionGroupList list, out QuestionGroup group, out Question question, out Answer answer)
    {
      question = null;
      answer = null;

      if (this.GroupBackendName == null)
      {
        group = list[this.GroupID];

        if (group != null)
        {
          this.GroupBackendName = group.BackendName;
          this.GroupOrder = group.GroupOrder;
        }
      }
      else
      {
        group = list[this.GroupBackendName];
      }

      // The question and answer outputs stay null when no group was found.
      if (group != null)
      {
        this.FindInList(group.Questions, out question, out answer);
      }

      return answer != null;
    }

    /// <summary>
    /// Follows the group overload's pattern: an ID lookup caches the question's backend name and
    /// order.
    /// </summary>
    public bool FindInList(QuestionList list, out Question question, out Answer answer)
    {
      answer = null;

      if (QuestionBackendName == null)
      {
        question = list[QuestionID];

        if (question != null)
        {
          QuestionBackendName = question.BackendName;
          QuestionOrder = question.QuestionOrder;
        }
      }
      else
      {
        question = list[QuestionBackendName];
      }

      if (question != null)
      {
        this.FindInList(question.Answers, out answer);
      }

      return answer != null;
    }

    /// <summary>
    /// Only the backend name is cached; answers carry no order here.
    /// </summary>
    public bool FindInList(AnswerList list, out Answer answer)
    {
      if (AnswerBackendName == null)
      {
        answer = list[AnswerID];

        if (answer != null)
        {
          AnswerBackendName = answer.BackendName;
        }
      }
      else
      {
        answer = list[AnswerBackendName];
      }

      return answer != null;
    }

    public bool IsAvailableInList(QuestionGroupList questionGroupList)
    {
      QuestionGroup group;
      Question question;
      Answer answer;

      // A null list gives false without any lookup.
      if (questionGroupList != null && this.FindInList(questionGroupList, out group, out question, out answer))
      {
        return true;
      }

      return false;
    }

    public bool IsVisibleInList(QuestionGroupList questionGroupList)
    {
      QuestionGroup group;
      Question question;
      Answer answer;

      // A question that is hidden still counts when common logic marks it AlwaysDisplay. The answer
      // itself must be visible.
      if (questionGroupList != null && this.FindInList(questionGroupList, out group, out question, out answer))
      {
        // The answer has to be visible too.
        if (question.Visible || question.CommonLogicValue == CommonLogicValues.AlwaysDisplay)
        {
          if (answer.Visible)
          {
            return true;
          }
        }
      }

      return false;
    }

    public bool IsVisibleInList(QuestionList questionList)
    {
      Question question;
      Answer answer;

      if (questionList != null && this.FindInList(questionList, out question, out answer))
      {
        if (question.Visible || question.CommonLogicValue == CommonLogicValues.AlwaysDisplay)
        {
          if (answer.Visible)
          {
            return true;
          }
        }
      }

      return false;
    }

    /// <summary>
    /// A pair counts as selected only when its question passes the same visibility rule and the
    /// question's CurrentAnswer equals the resolved answer under ==.
    /// </summary>
    public bool IsSelectedInList(QuestionGroupList questionGroupList)
    {
      QuestionGroup group;
      Question question;
      Answer answer;

      if (questionGroupList != null && this.FindInList(questionGroupList, out group, out question, out answer))
      {
        if (question.Visible || question.CommonLogicValue == CommonLogicValues.AlwaysDisplay)
        {
          if (question.CurrentAnswer == answer)
          {
            return true;
          }
        }
      }

      return false;
    }

    /// <summary>
    /// Same rule as the group overload, starting from a question list.
    /// </summary>
    public bool IsSelectedInList(QuestionList questionList)
    {
      Question question;
      Answer answer;

      if (questionList != null && this.FindInList(questionList, out question, out answer))
      {
        if (question.Visible || question.CommonLogicValue == CommonLogicValues.AlwaysDisplay)
        {
          if (question.CurrentAnswer == answer)
          {
            return true;
          }
        }
      }

      return false;
    }
  }
}
