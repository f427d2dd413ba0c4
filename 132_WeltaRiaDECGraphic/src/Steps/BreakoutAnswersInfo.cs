/*
 * Pairs a list of answer controls with a flag saying whether to load their images; the constructor
 * stores both as given, a null list included.
 */
namespace WeltaRia.DECGraphic.Steps
{
    using System.Collections.Generic;

    public class BreakoutAnswersInfo
    {
        public bool LoadImages { get; set; }

        public List<BaseAnswerControlWPF> NewAnswers { get; set; }

        public BreakoutAnswersInfo(bool loadImages, List<BaseAnswerControlWPF> newAnswers)
        {
            this.LoadImages = loadImages;
            this.NewAnswers = newAnswers;
        }
    }
}
