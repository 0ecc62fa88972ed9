using System;
using System.Collections;
using System.IO;
using System.Xml;

namespace BigStretch {
	public class clsStretchTips {
		private Random objRandom;
		private ArrayList m_tips;
		private bool m_loadsuccess;
		
		public clsStretchTips(string xmlplace)
		{
			// Seeded from the clock so each run gives a different order of tips.
			objRandom = new Random((int) (DateTime.Now.Ticks % int.MaxValue));
			
			m_tips = new ArrayList();
			m_loadsuccess = true;
			// The reader is built before the file check and closed once the file is read.
			XmlTextReader objXMLReader = new XmlTextReader(xmlplace);
			objXMLReader.XmlResolver = null;

			if (File.Exists(xmlplace)) {
				// Start by assuming that parsing of the file will be a success.
				while (objXMLReader.Read()) {
					// Every text node becomes a tip, whatever element it sits in.
					if (objXMLReader.NodeType == XmlNodeType.Text) {
						// We don't have an internal list built for this yet.
						// let's get that ready here.
						m_tips.Add(objXMLReader.Value);
					}
				}
				objXMLReader.Close();

				if (m_tips.Count <= 0) {
					// Set the loadsuccess value to false since we could not successfully read the file.
					m_loadsuccess = false;
				}
				
			} else {
				// Set the loadsuccess value to false since the file we need can't be found.
				m_loadsuccess = false;
			}
		}
		public string RandomTip() {
			// Next's upper bound is exclusive, so the index ranges from 0 to Count-1; with no tips
			// loaded this throws.
			return (string) m_tips[GetRandomNumber(0, m_tips.Count)];
		}
		// Provide a method by which the user can check to see if the loading of the XML datafile succeeded.
		public object LoadedOK {
			get { return m_loadsuccess; }
		}
		
		public int GetRandomNumber(int Low = 1, int High = 100) {
			// Returns a number between the Low and High paramaters passed.
			return objRandom.Next(Low, High);
		}
	}
}
