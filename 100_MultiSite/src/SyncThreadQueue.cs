/*
 * Runs each configured sync queue processor on its own background thread. The constructor reads
 * setup.config to build one SyncQueueProcessing per valid server entry and to set the pause
 * between polls. Start launches a BackgroundWorker per processor that sleeps, processes the next
 * queue item and repeats. Stop sets a shared flag that ends every loop after its current item.
 */
using System;
using System.Data.SqlClient;
using System.ComponentModel;
using System.IO;
using System.Threading;
using System.Collections.Generic;

namespace MultiSite
{
	public class SyncThreadQueue
	{
        private string m_sAppPath;

        List<SyncQueueProcessing> m_sqpList;
        /// <summary>
        /// Milliseconds each worker sleeps before every poll; 1000 unless the config sets
        /// throttleinterval.
        /// </summary>
        private int m_iThrottleInterval = 1000;
        List<BackgroundWorker> m_bgwList;
        /// <summary>
        /// Read by every worker loop; once it is true, each loop exits after finishing its current
        /// sleep and item.
        /// </summary>
        bool m_IsStopping;
        public SyncThreadQueue()
		{
            SyncThreadQueueConstructor();
		}

        public SyncThreadQueue(string InstallPath)
        {
            this.m_sAppPath = InstallPath;
            SyncThreadQueueConstructor();
        }

        private void SyncThreadQueueConstructor()
        {
            this.m_sqpList = new List<SyncQueueProcessing>();

            this.LoadConfigs();
        }

        /// <summary>
        /// With no install path, the assembly's own directory is used. setup.config is looked for
        /// there, then in the parent directory; if neither exists, no processors are created and
        /// Start launches no workers.
        /// </summary>
        private void LoadConfigs()
        {
            if(m_sAppPath == null || m_sAppPath.Length == 0){
                m_sAppPath = typeof(SyncThreadQueue).Assembly.Location;
                m_sAppPath = System.IO.Path.GetDirectoryName(m_sAppPath);
            }

            string configFilePath = m_sAppPath + "\\setup.config";
            if (!File.Exists(configFilePath))
            {
                configFilePath = m_sAppPath + "\\..\\setup.config";
            }
            if (File.Exists(configFilePath))
            {
                FileStream oConf = new FileStream(configFilePath, FileMode.Open);
                System.Xml.XmlDocument dom = new System.Xml.XmlDocument();
                dom.XmlResolver = null;
                dom.Load(oConf);
                // Settings are read only from the children of the document's first node, so that
                // node must be the root element for any to be found.
                System.Xml.XmlNode node = dom.FirstChild;

                foreach (System.Xml.XmlNode n in node.ChildNodes)
                {
                    if (n.NodeType == System.Xml.XmlNodeType.Element)
                    {
                        if (n.Attributes.Count > 0 || n.ChildNodes.Count > 0)
                        {
                            string theValue = "";
                            // For any element, the value of its first attribute, whatever its
                            // name, becomes theValue; elements with neither attributes nor
                            // children are skipped.
                            if (n.Attributes.Count > 0)
                            {
                                System.Xml.XmlAttribute attribute = n.Attributes[0];
                                attribute.Name.ToLower();
                                theValue = attribute.Value;
                            }

                            switch (n.Name.ToLower())
                            {
                                case "multisiteservers":
                                    foreach (System.Xml.XmlNode serverNode in n)
                                    {
                                        if (serverNode.Attributes != null && serverNode.Attributes.Count > 0)
                                        {
                                            // A child needs a type of "server" or "client"
                                            // (case-insensitive, trimmed) and a non-empty
                                            // installpath, which ipaddress holds; other children
                                            // are ignored. For example, type=" Server " with an
                                            // installpath yields a server processor.
                                            string typeValue = serverNode.Attributes["type"] != null ? serverNode.Attributes["type"].Value : "";
                                            string ipaddress = serverNode.Attributes["installpath"] != null ? serverNode.Attributes["installpath"].Value : null;
                                            RemotingServerType type = RemotingServerType.NotSet;
                                            if (typeValue.ToLower().Trim() == "server")
                                            {
                                                type = RemotingServerType.Server;
                                            }
                                            else if (typeValue.ToLower().Trim() == "client")
                                            {
                                                type = RemotingServerType.Client;
                                            }
                                            if (type != RemotingServerType.NotSet && ipaddress != null && ipaddress.Length > 0)
                                            {
                                                SyncQueueProcessing qp = new SyncQueueProcessing(type, ipaddress);
                                                this.m_sqpList.Add(qp);
                                            }
                                        }
                                    }
                                    break;
                                case "throttleinterval":
                                    int parsedInterval;
                                    // A non-numeric value keeps the previous interval.
                                    if (int.TryParse(theValue, out parsedInterval))
                                    {
                                        m_iThrottleInterval = parsedInterval;
                                    }
                                    break;
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Creates a fresh worker list and starts one worker per processor, passing the processor
        /// as the work argument. Clearing m_IsStopping first lets a stopped queue be started again.
        /// </summary>
        public void Start()
        {
            this.m_IsStopping = false;
            this.m_bgwList = new List<BackgroundWorker>();
            
            BackgroundWorker bgw;
            foreach (SyncQueueProcessing qp in this.m_sqpList)
            {
                bgw = new BackgroundWorker();
                bgw.WorkerSupportsCancellation = true;
                this.m_bgwList.Add(bgw);
                bgw.DoWork += new DoWorkEventHandler(bgw_DoWork);
                bgw.ProgressChanged += new ProgressChangedEventHandler(bgw_ProgressChanged);
                bgw.Disposed += new EventHandler(bgw_Disposed);
                bgw.RunWorkerAsync(qp);
            }
        }

        /// <summary>
        /// Does not wait; each worker finishes its current sleep and queue item before it sees the
        /// flag.
        /// </summary>
        public void Stop()
        {
            this.m_IsStopping = true;
            if (this.m_bgwList != null)
            {
                foreach (BackgroundWorker m_bgw in this.m_bgwList)
                {
                    m_bgw.CancelAsync();
                }
            }
        }

        

        void bgw_Disposed(object sender, EventArgs e)
        {
        }

        void bgw_ProgressChanged(object sender, ProgressChangedEventArgs e)
        {
        }

        void bgw_DoWork(object sender, DoWorkEventArgs e)
        {
            // Each pass sleeps the throttle interval and then handles at most one item, so with
            // the default 1000 ms a worker processes no more than about one item per second. The
            // loop ends through m_IsStopping; CancelAsync sets CancellationPending, which this
            // loop does not read.
            SyncQueueProcessing qp = (SyncQueueProcessing)e.Argument;
            if (qp != null)
            {
                while (!e.Cancel && this.m_IsStopping==false)
                {
                    Thread.Sleep(this.m_iThrottleInterval);
                    qp.ProcessNextQueueItem();
                }
            }
            else
            {
                // An exception thrown here is captured by the BackgroundWorker rather than
                // rethrown to the caller of Start.
                throw new Exception("SyncQueueProcessing object cannot be null");
            }



        }


    }
}
