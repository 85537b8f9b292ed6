using System;
using System.Reflection;
using System.IO;
using System.Collections;
using System.Xml;

namespace Stopwatch
{

public class AppSettingsReader    {
    //Private variables for a-list of application settings
    private string _skinType;
    private string _alarmFile;
    private string _alarmMode;
    private string _alarmCount;
    private string _alarmInterval;

    //Private list of errors encountered
    ArrayList _errors = new ArrayList();

    /// <summary>
    /// Only the skin gets a default; the alarm settings stay null until LoadSettings succeeds.
    /// </summary>
    public AppSettingsReader()
    {
        //Default skin
        _skinType = "";
    }

    /// <summary>
    /// The result ends in a backslash so a bare file name can be appended directly.
    /// </summary>
    private string GetAppPath()
    //Determines the path name for the this
    //application configuration file.
    {
        //we need the path to the application configuration file,
        //which is in this application folder
        string fileName = 
                Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) + @"\";
        
        //Return path only.
        return fileName;
    }

    public void LoadSettings()
    //Load the user configuration settings
    {
        //form full pathname to the config file
        string file = GetAppPath() + "StopWatch.config";

        //Load XML document
        XmlDocument doc = new XmlDocument();
        // External DTDs and entities are not fetched while parsing, so loading reads only this one
        // file.
        doc.XmlResolver = null;

        try
        {
            // A missing file or malformed XML lands in the catch below, and every setting keeps
            // its previous value.
            doc.Load(file);

            //Extract the settings
            _skinType = doc.GetElementsByTagName("skinType")[0].InnerText;
            // Each element must exist. A missing tag makes the [0] lookup yield null, so reading
            // InnerText throws and the remaining settings stay unchanged, while those read before
            // it are already assigned.
            _alarmFile = doc.GetElementsByTagName("alarmFile")[0].InnerText;
            _alarmMode = doc.GetElementsByTagName("alarmMode")[0].InnerText;
            _alarmCount = doc.GetElementsByTagName("alarmCount")[0].InnerText;
            _alarmInterval = doc.GetElementsByTagName("alarmInterval")[0].InnerText;
        }
        catch(Exception e)
        {
            _errors.Add(e.Message);
        }

    }

    public void SaveSettings()
    //Save the application configuration settings to file
    {
        //form full pathname to the config file
        string file = GetAppPath() + "StopWatch.config";

        //Load XML document
        XmlDocument doc = new XmlDocument();
        doc.XmlResolver = null;

        // Saving edits the existing file rather than creating one. If the file or any of the five
        // elements is missing, the exception comes before Save, so nothing is written.
        try
        {
            //Load the document
            doc.Load(file);

            //Set the values to match the members of this class
            doc.GetElementsByTagName("skinType")[0].InnerText = _skinType;
            doc.GetElementsByTagName("alarmFile")[0].InnerText = _alarmFile;
            doc.GetElementsByTagName("alarmMode")[0].InnerText = _alarmMode;
            doc.GetElementsByTagName("alarmCount")[0].InnerText = _alarmCount;
            doc.GetElementsByTagName("alarmInterval")[0].InnerText = _alarmInterval;

            //Save
            doc.Save(file);
        }
        catch(Exception e)
        {
            _errors.Add(e.Message);
        }

    }

    /// <summary>
    /// This returns the live list, which is never cleared, so messages pile up across every load
    /// and save.
    /// </summary>
    public ArrayList Errors
    {
        get
        {
            return _errors;
        }
    }

    //-----------------------------------------------------------------------
    //Public properties
    //-----------------------------------------------------------------------

    public string skinType
    //The type of skin file to load encapsulated as a property accessor
    {
        get
        {
            return _skinType;
        }
        set
        {
            _skinType = value;
        }
    }

    public string alarmFile
    //Sound file played by the alarm.
    {
        get
        {
            return _alarmFile;
        }
        set
        {
            _alarmFile = value;
        }
    }

    public string alarmMode
    //Alarm mode.
    {
        get
        {
            return _alarmMode;
        }
        set
        {
            _alarmMode = value;
        }
    }

    /// <summary>
    /// Kept as text exactly as found in the file; no number check is made here.
    /// </summary>
    public string alarmCount
    //Number of alarm repetitions.
    {
        get
        {
            return _alarmCount;
        }
        set
        {
            _alarmCount = value;
        }
    }

    public string alarmInterval
    //Interval between alarm repetitions.
    {
        get
        {
            return _alarmInterval;
        }
        set
        {
            _alarmInterval = value;
        }
    }

}

}
