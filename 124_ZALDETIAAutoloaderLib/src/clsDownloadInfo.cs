/*
 * Tracks the progress of a chunked download: it turns per-chunk timings into a running average
 * transfer rate, a completed percentage and a text estimate of the time left. Initialize sets the
 * chunk total and a prior rate, then StartTimer and StopTimer bracket each chunk, and every
 * StopTimer updates the average, the percentage and the estimate. Chunk progress fills only about
 * 90 percent, and the last 10 percent comes from a separate buffer share driven by AddBuffer and
 * UpdatePercentCompleted. Separate totals record how many KB came from cache and how many from web
 * services.
 */
using System;

using ADOX;
using ADODB;
using System.Data.SqlServerCe;
using System.Data.SQLite;
using System.Windows.Forms;

namespace ZALDETIA.AutoloaderLib
{
    public class clsDownloadInfo
    {
        private int m_nBuffer;
        private int m_nOverhead;
        private int m_nBufferPct;
        private int m_nBufferPctCounter;
        private int m_nBufferPctTotal;

        private int m_nPctCompleted;
        private int m_nPctCompletedBuffer;
        private int m_nEstTimeLeft;
        private string m_sEstTimeLeft;

        private int m_nTotalFileKB;
        private int m_nTotalFileChunks;
        private int m_nDownloadedFileChunks;

        private float m_fLastAvgTransferRate;
        private float m_fCurrentAvgTransferRate;

        private DateTime m_dtStart;

        private float m_fTimeTickInSec;

        private const int CHUNK_SIZE_KB = 90;
        private const int BUFFER = 10;

        private const int MAX_PCT = 100;

        private double m_dTotalFilesKBFromCache;
        private double m_dTotalFilesKBFromWebServices;

        public clsDownloadInfo()
        {
            m_nBuffer = 0;
            m_nOverhead = 0;
            m_nTotalFileKB = 0;
            m_nTotalFileChunks = 0;
            m_fLastAvgTransferRate = 0;
            m_nBufferPct = 0;
            m_nBufferPctCounter = 0;
            m_nBufferPctTotal = 0;
            m_nPctCompleted = 0;
            m_nPctCompletedBuffer = 0;
            m_nEstTimeLeft = 0;
            m_sEstTimeLeft = "";

            m_nDownloadedFileChunks = 0;
            m_fCurrentAvgTransferRate = 0;

            m_fTimeTickInSec = 0;

            m_dTotalFilesKBFromCache = 0;
            m_dTotalFilesKBFromWebServices = 0;
        }

        /// <summary>
        /// Stores the chunk total and a prior average rate, then computes a first estimate from
        /// that prior rate. The downloaded chunk count is not reset here.
        /// </summary>
        public void Initialize(int totalFileChunks, int overhead, int buffer, float avgTransferRate)
        {
            m_nBuffer = buffer;
            m_nOverhead = overhead;

            m_nTotalFileChunks = totalFileChunks;
            m_fLastAvgTransferRate = avgTransferRate;

            CalculateEstTimeLeft(m_fLastAvgTransferRate);           
        }

        /// <summary>
        /// Each StopTimer measures from the time set here, so this should be called before each
        /// chunk.
        /// </summary>
        public void StartTimer()
        {
            m_fTimeTickInSec = 0;
            m_dtStart = System.DateTime.Now;
        }

        public void StopTimer(Double FileSize)
        {
            float transferRate;

            if (FileSize > 0)
            {
                DateTime stop = System.DateTime.Now;
                m_fTimeTickInSec = (float)(stop - m_dtStart).TotalSeconds;
                //if Time is 0 set it to 15 millisecond which is average time milli object is set to
                if (m_fTimeTickInSec == 0)
                {
                    m_fTimeTickInSec = (float)0.015;
                }

                transferRate = (float)FileSize / m_fTimeTickInSec;
                // Running mean over the chunks so far, weighted by the chunk count, rounded to two
                // decimals. For example, an average of 100 over 2 chunks and a new rate of 130
                // give (200 + 130) / 3 = 110.
                m_fCurrentAvgTransferRate = (float)Math.Round(((m_fCurrentAvgTransferRate * m_nDownloadedFileChunks) + transferRate) / (m_nDownloadedFileChunks + 1), 2);
            }

            // The chunk is counted even when FileSize is zero and the average is left unchanged.
            m_nDownloadedFileChunks++;

            int pctCompleted = MAX_PCT;

            if (m_nTotalFileChunks > 0)
            {
                // Integer math that scales chunk progress to at most about 90, leaving room for
                // the 10 percent buffer. With 10 chunks and 5 done, 5000 / 110 = 45, and with all
                // 10 done, 10000 / 110 = 90.
                pctCompleted = (m_nDownloadedFileChunks * (MAX_PCT*10)) / (m_nTotalFileChunks * (BUFFER+1));
            }

            m_nPctCompleted = pctCompleted + m_nPctCompletedBuffer;

            if (m_nPctCompleted > MAX_PCT)
                m_nPctCompleted = MAX_PCT;

            CalculateEstTimeLeft(m_fCurrentAvgTransferRate);           
        }

        public void AddBuffer()
        {
            m_nBufferPctTotal++;
            // Integer division splits the 10 buffer points across the registered buffers. One
            // buffer gets 10, and three buffers get 3 each.
            m_nBufferPct = BUFFER / m_nBufferPctTotal;
        }

        /// <summary>
        /// Replaces the old buffer share in the percentage with a larger one. All AddBuffer calls
        /// should come first, because the step size depends on their final count.
        /// </summary>
        public void UpdatePercentCompleted()
        {
            m_nBufferPctCounter++;
            m_nPctCompleted = m_nPctCompleted - m_nPctCompletedBuffer;

            // On the last expected call the share is set to the full 10, which makes up the
            // rounding loss. With three buffers the shares run 3, 6, then 10.
            if (m_nBufferPctCounter == m_nBufferPctTotal)
                m_nPctCompletedBuffer = BUFFER;
            else
                m_nPctCompletedBuffer = m_nPctCompletedBuffer + m_nBufferPct;

            m_nPctCompleted = m_nPctCompleted + m_nPctCompletedBuffer;

            if (m_nPctCompleted > MAX_PCT)
                m_nPctCompleted = MAX_PCT;

        }

        public string EstTimeLeft
        {
            get
            {
                return m_sEstTimeLeft;
            }
        }

        public int PercentCompleted
        {
            get
            {
                return m_nPctCompleted;
            }
        }

        public float LastAvgTransferRate
        {
            get
            {
                return m_fLastAvgTransferRate;
            }
        }

        public float CurrentAvgTransferRate
        {
            get
            {
                return m_fCurrentAvgTransferRate;
            }
        }

        public int TotalSizeKB
        {
            get
            {
                // Size is estimated from the fixed 90 KB chunk size, so 10 chunks report 900 KB.
                return m_nTotalFileChunks * CHUNK_SIZE_KB;
            }
        }

        public double TotalFilesKBFromCache
        {
            get
            {
                return m_dTotalFilesKBFromCache;
            }
            set
            {
                m_dTotalFilesKBFromCache = value;
            }
        }

        public double TotalFilesKBFromWebServices
        {
            get
            {
                return m_dTotalFilesKBFromWebServices;
            }
            set
            {
                m_dTotalFilesKBFromWebServices = value;
            }
        }

        public int TotalChunks
        {
            get
            {
                return m_nTotalFileChunks;
            }
        }

        /// <summary>
        /// Adds a file size to the cache total or to the web services total, depending on where the
        /// file came from.
        /// </summary>
        public void AddToTotalFilesKB(bool FileInCache, double FileSizeKB)
        {
            
            if (FileInCache)
            {
                this.TotalFilesKBFromCache = this.TotalFilesKBFromCache + FileSizeKB;
            }
            else
            {
                this.TotalFilesKBFromWebServices = this.TotalFilesKBFromWebServices + FileSizeKB;
            }
        }

        private void CalculateEstTimeLeft(float transferRate)
        {
            // Remaining KB is estimated as the remaining chunks times 90. If more chunks were
            // counted than the total, the difference is made positive.
            m_nTotalFileKB = (m_nTotalFileChunks - m_nDownloadedFileChunks) * CHUNK_SIZE_KB;
            if (m_nTotalFileKB < 0)
                m_nTotalFileKB = m_nTotalFileKB * (-1);

            // The rate is KB per second, coming from StopTimer. A zero rate, such as at Initialize
            // with no history, gives no estimate and leaves the time at zero.
            if (transferRate > 0)
                m_nEstTimeLeft = (int)(m_nTotalFileKB / transferRate);
            else
                m_nEstTimeLeft = 0;
            UpdateEstTimeLeft();
        }

        private void UpdateEstTimeLeft()
        {
            // Splits the seconds into hours, minutes and seconds. For example, 3725 seconds
            // becomes "1 hr 2 min 5 sec", and 0 becomes "0 sec".
            int iHours = m_nEstTimeLeft / 3600;
            int iRemSec = m_nEstTimeLeft % 3600;
            int iMins = iRemSec / 60;
            int iSecs = iRemSec % 60;

            m_sEstTimeLeft = "";

            // Hours and minutes are shown only when non-zero, but seconds are always shown.
            if (iHours > 0)
                m_sEstTimeLeft = iHours.ToString() + " hr ";

            if (iMins > 0)
                m_sEstTimeLeft = m_sEstTimeLeft + iMins.ToString() + " min ";

            m_sEstTimeLeft = m_sEstTimeLeft + iSecs.ToString() + " sec";
        }
    }
}
