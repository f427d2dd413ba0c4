/*
 * Builds a display award for a recommendation from a name, an image path and an integer award
 * type, and loads its image once, at construction. The constructor stores the name and type before
 * calling SetImage, because the fallback image is chosen from the type. After that, the properties
 * only get and set the stored fields.
 */
using System;
using System.Windows.Media.Imaging;

namespace WeltaRia
{
    public class StandardSizeRecommendationAward : IStandardSizeRecommendationAward
    {
        private BitmapImage m_image;
        private string m_name;
        private StandardSizeRecommendationAwardTypes m_type;

        public StandardSizeRecommendationAward(string name, string filePath, int type)
        {
            m_name = name;
            // The int is cast without a range check. A value that names no enum member still works
            // and ends up with the generic default image.
            m_type = (StandardSizeRecommendationAwardTypes)type;
            SetImage(filePath);
        }

        #region IStandardSizeRecommendationAward Members

        public BitmapImage Image
        {
            get { return m_image; }
            set { m_image = value; }
        }

        public string Name
        {
            get { return m_name; }
            set { m_name = value; }
        }

        public StandardSizeRecommendationAwardTypes Type
        {
            get { return m_type; }
            set { m_type = value; }
        }

        #endregion

        /// <summary>
        /// Sets the image to the offer value or defaults when the value is empty.
        /// </summary>
        /// <param name="filePath"></param>
        private void SetImage(string filePath)
        {
            // This stays true unless the file loads. A missing path (File.Exists is false for null
            // or empty) or any exception thrown inside the try both lead to the built-in image,
            // replacing any partly built one.
            bool useDefault = true;

            if (System.IO.File.Exists(filePath))
            {
                try
                {
                    m_image = new BitmapImage();
                    m_image.BeginInit();
                    m_image.UriSource = new Uri(filePath);
                    m_image.EndInit();
                    useDefault = false;
                }
                catch { }
            }

            if (useDefault)
            {
                // This starts as the generic image. Only BestFit and BestPrice replace it, so
                // every other type keeps it.
                string imageSource = @"pack://application:,,,/WindowClassLibrary;component/resources/SizeRecAwardOther.png";
                switch (m_type)
                {
                    case StandardSizeRecommendationAwardTypes.BestFit:
                        imageSource = @"pack://application:,,,/WindowClassLibrary;component/resources/SizeRecAwardBestFit.png";
                        break;
                    case StandardSizeRecommendationAwardTypes.BestPrice:
                        imageSource = @"pack://application:,,,/WindowClassLibrary;component/resources/SizeRecAwardBestPrice.png";
                        break;

                }
                m_image = new BitmapImage();
                m_image.BeginInit();
                m_image.UriSource = new Uri(imageSource);
                m_image.EndInit();
            }
        }
    }
}
