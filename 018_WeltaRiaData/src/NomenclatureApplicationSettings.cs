/*
 * Collects the question/answer pairs that a nomenclature mapping has already answered and tracks
 * how far into the questions that mapping reaches. Callers feed pairs through
 * ProcessMappedAnswers, or through the grille helpers that build synthetic grille pairs first.
 * Each pair raises the furthest position seen per question level, ordered by group order and then
 * question order. IsQuestionPastFinalMapped then compares a question against that furthest point.
 * MappedAnswers, MappedQuestionIDs and both order dictionaries must be set by the caller before
 * any processing, and the dictionaries need an entry for every level passed in.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace WeltaRia.Data
{
  public class NomenclatureApplicationSettings
  {
    public static readonly Guid GRILLE_TYPE_QUESTION_ID = new Guid("3CB393D0-C6CE-4721-8144-1EC2A3CF9274");
    public static readonly Guid GRILLE_PATTERN_QUESTION_ID = new Guid("3CB393D0-C6CE-4721-8144-1EC2A3CF9275");
    public static readonly Guid GRILLES_GROUP_ID = new Guid("2DC1943E-751C-426B-9A11-FC91E4F4CC6C");

    /// <summary>
    /// Per-instance caches that give each grille number a stable generated answer ID.
    /// </summary>
    private Dictionary<int, Guid> m_oGAIToAnswerID;
    private Dictionary<int, Guid> m_oGPIToAnswerID;

    public QAPairList MappedAnswers { get; set; }
    public HashSet<Guid> MappedQuestionIDs { get; set; }
    public QAPairQuestionLevel MaxMappedQuestionLevel { get; set; }
    public Dictionary<QAPairQuestionLevel, Int32> MaxMappedGroupOrders { get; set; }
    public Dictionary<QAPairQuestionLevel, Int32> MaxMappedQuestionOrders { get; set; }
    public Int32 GrillesGroupOrder { get; set; }

    public NomenclatureApplicationSettings(AWindowset windowSet)
    {
      // Uses the first window's grille group order only when it is present and non-zero. Otherwise
      // Int32.MaxValue places the grilles group after every real group.
      if (windowSet != null && windowSet.Windows.Count > 0 && windowSet.Windows[0].GrilleQuestionGroup != null && windowSet.Windows[0].GrilleQuestionGroup.GroupOrder != 0)
      {
        GrillesGroupOrder = windowSet.Windows[0].GrilleQuestionGroup.GroupOrder;
      }
      else
      {
        GrillesGroupOrder = Int32.MaxValue;
      }
    }

    /// <summary>
    /// Creates the cache lazily. The first request for a number stores a new random Guid, and
    /// repeat requests return that same Guid, so equal numbers give equal QAPairs within this
    /// instance.
    /// </summary>
    public Guid GetAnswerIDForGAI(int gai)
    {
      if (m_oGAIToAnswerID == null)
      {
        m_oGAIToAnswerID = new Dictionary<int, Guid>();
      }

      Guid guid;
      if (!m_oGAIToAnswerID.TryGetValue(gai, out guid))
      {
        guid = Guid.NewGuid();
        m_oGAIToAnswerID.Add(gai, guid);
      }

      return guid;
    }

    public Guid GetAnswerIDForGPI(int gpi)
    {
      if (m_oGPIToAnswerID == null)
      {
        m_oGPIToAnswerID = new Dictionary<int, Guid>();
      }

      Guid guid;
      if (!m_oGPIToAnswerID.TryGetValue(gpi, out guid))
      {
        guid = Guid.NewGuid();
        m_oGPIToAnswerID.Add(gpi, guid);
      }

      return guid;
    }

    /// <summary>
    /// Builds a grille pattern pair at Window level. QuestionOrder Int32.MaxValue sorts it after
    /// the grille type question, which uses 0.
    /// </summary>
    internal void ProcessMappedGrillePattern(int gpi)
    {
      // A grille mapping means mapping reaches at least Window level, so an unset level is raised
      // to it.
      if (MaxMappedQuestionLevel == QAPairQuestionLevel.NotSet)
      {
        MaxMappedQuestionLevel = QAPairQuestionLevel.Window;
      }

      QAPair qaPair = new QAPair(GRILLE_PATTERN_QUESTION_ID, GetAnswerIDForGPI(gpi))
      {
        GroupID = GRILLES_GROUP_ID,
        GroupOrder = GrillesGroupOrder,
        QuestionOrder = Int32.MaxValue,
        QuestionLevel = QAPairQuestionLevel.GrillePattern,
        AnswerBackendName = gpi.ToString(),
        QuestionBackendName = "Grille Pattern",
        GroupBackendName = "Grilles",
      };

      ProcessMappedAnswers(new QAPairList(1) { qaPair }, QAPairQuestionLevel.Window);
      // Also marks the grille type question as mapped, even though no type answer is added here.
      MappedQuestionIDs.Add(GRILLE_TYPE_QUESTION_ID);
    }

    internal void ProcessMappedGrilleApp(int gai)
    {
      if (MaxMappedQuestionLevel == QAPairQuestionLevel.NotSet)
      {
        MaxMappedQuestionLevel = QAPairQuestionLevel.Window;
      }

      QAPair qaPair = new QAPair(GRILLE_TYPE_QUESTION_ID, GetAnswerIDForGAI(gai))
      {
        GroupID = GRILLES_GROUP_ID,
        GroupOrder = GrillesGroupOrder,
        QuestionOrder = 0,
        QuestionLevel = QAPairQuestionLevel.GrilleApp,
        AnswerBackendName = gai.ToString(),
        QuestionBackendName = "Grille Type",
        GroupBackendName = "Grilles",
      };

      ProcessMappedAnswers(new QAPairList(1) { qaPair }, QAPairQuestionLevel.Window);
    }

    /// <summary>
    /// Skips pairs already present; Contains matches by question and answer ID through
    /// QAPair.Equals. Indexing the order dictionaries throws if questionLevel has no entry.
    /// </summary>
    internal void ProcessMappedAnswers(QAPairList mappedAnswers, QAPairQuestionLevel questionLevel)
    {
      foreach (var mappedAnswer in mappedAnswers)
      {
        if (!MappedAnswers.Contains(mappedAnswer))
        {
          MappedAnswers.Add(mappedAnswer);
          MappedQuestionIDs.Add(mappedAnswer.QuestionID);

          // Keeps the largest (group order, question order) pair. From stored (5, 2), an answer at
          // (5, 3) replaces it with (5, 3), while one at (4, 9) leaves it unchanged.
          if (MaxMappedGroupOrders[questionLevel] < mappedAnswer.GroupOrder ||
            (MaxMappedGroupOrders[questionLevel] == mappedAnswer.GroupOrder && MaxMappedQuestionOrders[questionLevel] < mappedAnswer.QuestionOrder))
          {
            MaxMappedGroupOrders[questionLevel] = mappedAnswer.GroupOrder;
            MaxMappedQuestionOrders[questionLevel] = mappedAnswer.QuestionOrder;
          }
        }
      }
    }

    /// <summary>
    /// Compares levels by their enum values. A higher level than mapped is past, and a lower one
    /// never is. At the same level, for a maximum of (5, 3): group 6 is past, group 5 with question
    /// 4 is past, and group 5 with question 3 is not.
    /// </summary>
    public bool IsQuestionPastFinalMapped(QAPairQuestionLevel questionLevel, QuestionGroup chosenGroup, Question chosenQuestion)
    {
      if (questionLevel > MaxMappedQuestionLevel)
      {
        return true;
      }
      else if (questionLevel == MaxMappedQuestionLevel)
      {
        Int32 maxMappedGroupOrder = MaxMappedGroupOrders[questionLevel];
        Int32 maxMappedQuestionOrder = MaxMappedQuestionOrders[questionLevel];

        if (chosenGroup.GroupOrder > maxMappedGroupOrder ||
          (chosenGroup.GroupOrder == maxMappedGroupOrder && chosenQuestion.QuestionOrder > maxMappedQuestionOrder))
        {
          return true;
        }
      }

      return false;
    }
  }
}
