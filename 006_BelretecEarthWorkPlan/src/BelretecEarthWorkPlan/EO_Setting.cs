using System;
using System.IO;
using System.Xml.Serialization;

namespace BelretecEarthWorkPlan
{
    /// <summary>
    /// Settings of the earthwork construction plan, kept in a file between sessions.
    /// </summary>
    public class EO_Setting
    {
        /// <summary>
        /// The settings file, in the user's application data folder.
        /// </summary>
        public static string FilePath = Path.Combine(
            Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData),
            "BelretecEarthWorkPlan", "EarthWorkSetting.xml");

        // Grid spacing along X (horizontal interval) and Y (vertical interval).
        public double XSpace = 20.0;
        public double YSpace = 20.0;
        // Totals per grid row and column.
        public bool DrawHorVerStatTable = true;
        // Grid spacing labelled along the edges.
        public bool DrawStatGridSpace = true;
        // Volumes that follow the zero line instead of the four-corner formulas.
        public bool AccurateCalculate = false;

        /// <summary>
        /// The saved settings, or the defaults when nothing was saved yet.
        /// </summary>
        public static EO_Setting ReadFromFile()
        {
            if (!File.Exists(FilePath))
                return new EO_Setting();
            using (StreamReader reader = new StreamReader(FilePath))
                return (EO_Setting)new XmlSerializer(typeof(EO_Setting)).Deserialize(reader);
        }

        public void WriteToFile()
        {
            Directory.CreateDirectory(Path.GetDirectoryName(FilePath));
            using (StreamWriter writer = new StreamWriter(FilePath))
                new XmlSerializer(typeof(EO_Setting)).Serialize(writer, this);
        }
    }
}
