using System;

namespace WeltaRia
{
    /// <summary>
    /// Represents an entry door question.
    /// </summary>
    public class EntryDoorQuestion
    {
        /// <summary>
        /// Gets the unique identifier of the question.
        /// </summary>
        public Guid Id { get; private set; }

        /// <summary>
        /// Gets the category of the question.
        /// </summary>
        public EntryDoorQuestionCategories Category { get; private set; }

        /// <summary>
        /// Gets a value indicating whether this instance has main glass.
        /// </summary>
        /// <value>
        ///   <c>true</c> if this instance has main glass; otherwise, <c>false</c>.
        /// </value>
        public bool MainGlass { get; private set; }

        /// <summary>
        /// Initializes a new instance of the <see cref="EntryDoorQuestion"/> class.
        /// </summary>
        /// <param name="id">The unique identifier of the question.</param>
        /// <param name="category">The category of the question.</param>
        public EntryDoorQuestion(Guid id, EntryDoorQuestionCategories category)
            : this(id, category, false)
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="EntryDoorQuestion" /> class.
        /// </summary>
        /// <param name="id">The unique identifier of the question.</param>
        /// <param name="category">The category of the question.</param>
        /// <param name="mainGlass">if set to <c>true</c>[main glass].</param>
        public EntryDoorQuestion(Guid id, EntryDoorQuestionCategories category, bool mainGlass)
        {
            Id = id;
            Category = category;
            // MainGlass can only be true for Glass questions; passing true with any other category
            // stores false. This line reads Category, so it must stay after the line that sets it.
            MainGlass = mainGlass && Category == EntryDoorQuestionCategories.Glass;
        }
    }
}
