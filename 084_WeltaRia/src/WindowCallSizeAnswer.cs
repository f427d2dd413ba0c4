namespace WeltaRia
{
    /// <summary>
    /// A call size: the width answer and the height answer that make it. Two call sizes are
    /// equal when their width and height values are, so a dictionary holds each pair once.
    /// </summary>
    public class WindowCallSizeAnswer
    {
        public WindowCallSizeAnswer() { }
        public WindowCallSizeAnswer(Answer widthAnswer, Answer heightAnswer) : this(widthAnswer, heightAnswer, false) { }
        public WindowCallSizeAnswer(Answer widthAnswer, Answer heightAnswer, bool meetsEgress)
        {
            WidthAnswer = widthAnswer; HeightAnswer = heightAnswer; MeetsEgress = meetsEgress;
        }

        public Answer WidthAnswer { get; set; }
        public Answer HeightAnswer { get; set; }
        public bool MeetsEgress { get; set; }

        public override bool Equals(object obj)
        {
            WindowCallSizeAnswer o = obj as WindowCallSizeAnswer;
            return o != null && WidthAnswer?.FloatValue == o.WidthAnswer?.FloatValue && HeightAnswer?.FloatValue == o.HeightAnswer?.FloatValue;
        }

        public override int GetHashCode()
        {
            return (WidthAnswer?.FloatValue ?? 0f).GetHashCode() * 31 + (HeightAnswer?.FloatValue ?? 0f).GetHashCode();
        }
    }
}
