/*
 * Builds a GInfo CAD object for a Revit room. It turns a caller-supplied list of requested field
 * keys into typed fields, each carrying a German label, an English label, a column name, a type, a
 * max length, a read-only flag and a value. The room method reads every room value up front,
 * before any key is looked at. It then walks the key list. Keys found in defaultRoomParams use the
 * fixed room fields. All other keys go to the generic lookup, which tries the instance parameter
 * first and then the type parameter. Values are formatted as text, and failed reads are appended
 * to the plugin-wide errorMessages list and logged. The code depends on shared command state:
 * m_revit for the active document, isMetric for choosing units, m_currentBuildingID,
 * m_globalTransform and defaultRoomParams.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml;
using System.Windows.Forms;
using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Architecture;
using Autodesk.Revit.DB.ExtensibleStorage;
using Autodesk.Revit.DB.Structure;
using Autodesk.Revit.UI;
using System.Drawing;

namespace RevitTCPServerPlugin
{
  public partial class Command_GInfo : IExternalCommand
  {
    /// <summary>
    /// Values come out in request order, and a key that appears twice yields two fields. A key in
    /// defaultRoomParams that matches none of the branches below adds nothing. Every value is read
    /// eagerly, even when it is never requested, so each get_Parameter(BuiltInParameter) call here
    /// runs for every room.
    /// </summary>
    private RevitObjects.GInfoCADObject GetGInfoCADObjectFromRevitElement(Room element, ref List<string> parameters)
    {
      //Get Raumname
      string roomName = "";
      roomName = element.Name;
      // Only strips the number when both number and name are non-blank and the number occurs
      // inside Name. For example, Name "Büro 101" with Number "101" becomes "Büro " and then
      // "Büro" after TrimEnd.
      if ((element.Number != null) && (element.Number.Trim() != "") && (element.Name != null) && (element.Name.Trim() != "") && (element.Name.IndexOf(element.Number) > -1))
      {
        roomName = element.Name.Replace(element.Number, " ").TrimEnd();
      }
      // The numeric id and UniqueId identify the room. The three literals give the object class
      // and its German and English labels.
      var cadObject = new RevitObjects.GInfoCADObject(element.Id.IntegerValue, element.UniqueId, "REVITDBROOM", "Raum", "Room", roomName);
      List<RevitObjects.GInfoFeld> listFelds = new List<RevitObjects.GInfoFeld>();
      //Get BoundingBOX
      var bb = element.get_BoundingBox(m_revit.ActiveUIDocument.Document.ActiveView);
      //Get room height above ceiling
      double room_height_above_ceiling = 0.0;
      // The bounding box is taken in the active view and may be null. In that case the metric
      // height above ceiling stays 0.0.
      if (bb != null)
      {
        // Revit internal lengths are feet, so 0.3048 gives metres. For example, a Z span of 9.8425
        // ft gives 3.0 m.
        room_height_above_ceiling = (bb.Max.Z - bb.Min.Z) * 0.3048;
      }
      double heightMeters = element.UnboundedHeight * 0.3048;
      // Square feet to square metres: 100 sq ft becomes 9.290304 m².
      double areaMeters = element.Area * 0.09290304;
      string raumname = element.get_Parameter(BuiltInParameter.ROOM_NAME).AsString();
      string raumnummer = element.get_Parameter(BuiltInParameter.ROOM_NUMBER).AsString();
      string raumkommentare = element.get_Parameter(BuiltInParameter.ALL_MODEL_INSTANCE_COMMENTS).AsString();
      string levelName = "";
      // The upper limit level is stored as an element id and resolved to its element name. The
      // name stays "" when the id is invalid or the element is missing.
      ElementId elemId = element.get_Parameter(BuiltInParameter.ROOM_UPPER_LEVEL).AsElementId();
      if (elemId != null && elemId != ElementId.InvalidElementId)
      {
        Element levelUpper = RevitTCPServerPlugin.GetElement(m_revit.ActiveUIDocument.Document, elemId);
        if (levelUpper != null)
          levelName = levelUpper.Name;
      }
      // -1 is sent as the LEVEL value when GetLevel finds no level.
      int levelId = -1;
      Level level = RevitTCPServerPlugin.GetLevel(element);
      if (level != null)
      {
        levelId = level.Id.IntegerValue;
      }
      double raumOffsetVerUp = element.get_Parameter(BuiltInParameter.ROOM_UPPER_OFFSET).AsDouble();
      double raumOffsetVerUpMeters = raumOffsetVerUp * 0.3048;
      double raumOffsetVerLow = element.get_Parameter(BuiltInParameter.ROOM_LOWER_OFFSET).AsDouble();
      double raumOffsetVerUpLow = raumOffsetVerLow * 0.3048;
      double raumUmfang = element.get_Parameter(BuiltInParameter.ROOM_PERIMETER).AsDouble();
      double raumUmfangMeters = raumUmfang * 0.3048;
      string ffgkategory = "";
      // Looked up by the parameter's display name, so the value stays "" on models without this
      // shared or project parameter.
      var ffgk = element.get_Parameter("Kategorie");
      if (ffgk != null)
        ffgkategory = ffgk.AsString();
      string ffgDinRaumschluessel = "";
      // This parameter holds an element id rather than text. The emitted value is the referenced
      // element's name.
      var ffgdinraumschluessel = element.get_Parameter("Raumschlüssel Nutzart DIN 277");
      if(ffgdinraumschluessel != null)
      {
        ElementId elId = ffgdinraumschluessel.AsElementId();
        if(elId != null && elId != ElementId.InvalidElementId)
        {
          Element elm = RevitTCPServerPlugin.GetElement(m_revit.ActiveUIDocument.Document, elId);
          if(elm != null)
          {
            ffgDinRaumschluessel = elm.Name;
          }
        }
      }
      var ffgAnrechenbarkeit = element.get_Parameter("Anrechenbarkeit");
      string ffgAnrechenbarkeitStr = "";
      if (ffgAnrechenbarkeit != null)
      {
        ElementId elId = ffgAnrechenbarkeit.AsElementId();
        if (elId != null && elId != ElementId.InvalidElementId)
        {
          Element elm = RevitTCPServerPlugin.GetElement(m_revit.ActiveUIDocument.Document, elId);
          if (elm != null)
          {
            ffgAnrechenbarkeitStr = elm.Name;
          }
        }
      }
      // The name resolved here also gates the plaster deduction amount further down.
      var ffgPutzabzug = element.get_Parameter("Schlüssel Putzabzug");
      string ffgPutzabzugStr = "";
      if (ffgPutzabzug != null)
      {
        ElementId elId = ffgPutzabzug.AsElementId();
        if (elId != null)
        {
          Element elm = RevitTCPServerPlugin.GetElement(m_revit.ActiveUIDocument.Document, elId);
          if(elm != null)
          {
            ffgPutzabzugStr = elm.Name;
          }
        }
      }

      string ffgTKokkupancy = element.get_Parameter(BuiltInParameter.ROOM_OCCUPANCY).AsString();
      string ffgTKkostendepartment = element.get_Parameter(BuiltInParameter.ROOM_DEPARTMENT).AsString();
      string ffgoFinishbasebf1 = element.get_Parameter(BuiltInParameter.ROOM_FINISH_BASE).AsString();
      string ffgoFinishceilingfloor = element.get_Parameter(BuiltInParameter.ROOM_FINISH_CEILING).AsString();
      string rfbMaterialwall = element.get_Parameter(BuiltInParameter.ROOM_FINISH_WALL).AsString();
      string rfbMaterialfloor = element.get_Parameter(BuiltInParameter.ROOM_FINISH_FLOOR).AsString();
      // Defaults to a factor of 1.0 when the room lacks "Faktor Anrechenbarkeit".
      double usedAreaAnrechenbarkeit = 1.0;
      var ffgParamFaktorAnrechenbarkeit = element.get_Parameter("Faktor Anrechenbarkeit");
      if (ffgParamFaktorAnrechenbarkeit != null)
        usedAreaAnrechenbarkeit = element.get_Parameter("Faktor Anrechenbarkeit").AsDouble();

      double usedAreaPutzabzug = 0.0;
      var ffgParamPutzabzug = element.get_Parameter("Putzabzug");
      if (ffgParamPutzabzug != null)
      {
        // The deduction amount is only taken when the deduction key resolved to a non-empty name.
        // Otherwise 0.0 is reported even if "Putzabzug" holds a value.
        if (ffgPutzabzugStr != "")
        {
          usedAreaPutzabzug = element.get_Parameter("Putzabzug").AsDouble() * 0.3048;
        }
        else
        {
          usedAreaPutzabzug = 0.0;
        }
      }
      string designOption = "";
      var designParam = element.get_Parameter(BuiltInParameter.ELEM_DESIGN_OPTION_ID);
      // GetNameFromReferencedObject returns "" when the id resolves to no element.
      if (designParam != null)
        designOption = GetNameFromReferencedObject(designParam.AsElementId());
      string phaseName = "";
      ElementId phaseId = element.get_Parameter(BuiltInParameter.ROOM_PHASE_ID).AsElementId();
      if (phaseId != null)
        phaseName = RevitTCPServerPlugin.GetElement(m_revit.ActiveUIDocument.Document, phaseId).Name;
      
	  string okFFB = "";
      var okffbParam = element.get_Parameter("OK FFB");
      if (okffbParam != null)
        okFFB = element.get_Parameter("OK FFB").AsString();
      string okRFB = "";
      var okrfbParam = element.get_Parameter("OK RFB");
      if (okrfbParam != null)
        okRFB = element.get_Parameter("OK RFB").AsString();
      // Only a LocationPoint counts as a location. The point is later used to find the enclosing
      // area object for AREAOBJECT.
      XYZ result = null;
      bool hasLocation = false;
      if (element.Location != null)
      {
        Location loc = element.Location;
        if (loc is LocationPoint)
        {
          LocationPoint lp = element.Location as LocationPoint;
          result = lp.Point;
          hasLocation = true;
        }
      }
      foreach (var param in parameters)
      {
        if (defaultRoomParams.Contains(param))
        {
          //AREA
          if (param.Equals("AREA"))
          {
            // With isMetric the converted value is sent. Otherwise the raw internal value in
            // square feet is sent.
            if (isMetric)
            {
              listFelds.Add(new RevitObjects.GInfoFeld("AREA", "Raumfläche", "Room area", "RAUMFLAECHE", "DOUBLE", 0, true, FormatNumber(areaMeters)));
            }
            else
            {
              listFelds.Add(new RevitObjects.GInfoFeld("AREA", "Raumfläche", "Room area", "RAUMFLAECHE", "DOUBLE", 0, true, FormatNumber(element.Area)));
            }
          }

          //HEIGHTABOVECEILING
          if (param.Equals("HEIGHTABOVECEILING"))
          {
            if (isMetric)
            {
              listFelds.Add(new RevitObjects.GInfoFeld("HEIGHTABOVECEILING", "HöheÜberDecke", "Height above ceiling", "HOEHEUEBERDECKE", "DOUBLE", 0, true, FormatNumber(room_height_above_ceiling)));
            }
            else
            {
              // The imperial branch recomputes the span in feet, falling back to 0.0 when no
              // bounding box exists.
              listFelds.Add(new RevitObjects.GInfoFeld("HEIGHTABOVECEILING", "HöheÜberDecke", "Height above ceiling", "HOEHEUEBERDECKE", "DOUBLE", 0, true, FormatNumber(bb != null ? (bb.Max.Z - bb.Min.Z) : 0.0)));
            }
          }

          //HEIGHT
          if (param.Equals("HEIGHT"))
          {
            if (isMetric)
            {
              listFelds.Add(new RevitObjects.GInfoFeld("HEIGHT", "Raumhöhe", "Room height", "RAUMHOEHE", "DOUBLE", 0, true, FormatNumber(heightMeters)));
            }
            else
            {
              listFelds.Add(new RevitObjects.GInfoFeld("HEIGHT", "Raumhöhe", "Room height", "RAUMHOEHE", "DOUBLE", 0, true, FormatNumber(element.UnboundedHeight)));
            }
          }

          //ROOMNAME
          if (param.Equals("ROOMNAME"))
          {
            listFelds.Add(new RevitObjects.GInfoFeld("ROOMNAME", "Raumname", "Room name", "RAUMNAME", "STRING", 255, false, roomName));
          }

          //ROOMNUMBER
          if (param.Equals("ROOMNUMBER"))
          {
            listFelds.Add(new RevitObjects.GInfoFeld("ROOMNUMBER", "Raumnummer", "Room number", "RAUMNUMER", "STRING", 255, false, raumnummer));
          }

          //ROOMCOMMENT
          if (param.Equals("ROOMCOMMENT"))
          {
            listFelds.Add(new RevitObjects.GInfoFeld("ROOMCOMMENT", "Kommentare", "Comments", "KOMMENTARE", "STRING", 255, false, raumkommentare));
          }

          //LEVEL
          if (param.Equals("LEVEL"))
          {
            // The seventh GInfoFeld argument carries the read-only flag, as the generic path
            // passes param.IsReadOnly there. Here true marks the level id as not editable.
            listFelds.Add(new RevitObjects.GInfoFeld("LEVEL", "Geschoss", "Level", "LEVEL", "INTEGER", 0, true, levelId.ToString()));
          }

          //ROOMUPPERLEVEL
          if (param.Equals("ROOMUPPERLEVEL"))
          {
            listFelds.Add(new RevitObjects.GInfoFeld("ROOMUPPERLEVEL", "Obergrenze", "Room upper level", "OBERGRENZE", "STRING", 255, false, levelName));
          }

          //ROOMUPPEROFFSET
          if (param.Equals("ROOMUPPEROFFSET"))
          {
            if (isMetric)
            {
              // Upper and lower offsets are flagged writable (false), unlike the computed area,
              // height and perimeter.
              listFelds.Add(new RevitObjects.GInfoFeld("ROOMUPPEROFFSET", "Versatz Oberkante", "Room upper offset", "VERSATZ_OBERKANTE", "DOUBLE", 0, false, FormatNumber(raumOffsetVerUpMeters)));
            }
            else
            {
              listFelds.Add(new RevitObjects.GInfoFeld("ROOMUPPEROFFSET", "Versatz Oberkante", "Room upper offset", "VERSATZ_OBERKANTE", "DOUBLE", 0, false, FormatNumber(raumOffsetVerUp)));
            }
          }

          //ROOMLOWERFFSET
          if (param.Equals("ROOMLOWERFFSET"))
          {
            if (isMetric)
            {
              listFelds.Add(new RevitObjects.GInfoFeld("ROOMLOWERFFSET", "Basisversatz", "Room lower offset", "BASISVERSATZ", "DOUBLE", 0, false, FormatNumber(raumOffsetVerUpLow)));
            }
            else
            {
              listFelds.Add(new RevitObjects.GInfoFeld("ROOMLOWERFFSET", "Basisversatz", "Room lower offset", "BASISVERSATZ", "DOUBLE", 0, false, FormatNumber(raumOffsetVerLow)));
            }
          }

          //PERIMETER
          if (param.Equals("PERIMETER"))
          {
            if (isMetric)
            {
              listFelds.Add(new RevitObjects.GInfoFeld("PERIMETER", "Umfang", "Room perimeter", "UMFANG", "DOUBLE", 0, true, FormatNumber(raumUmfangMeters)));
            }
            else
            {
              listFelds.Add(new RevitObjects.GInfoFeld("PERIMETER", "Umfang", "Room perimeter", "UMFANG", "DOUBLE", 0, true, FormatNumber(raumUmfang)));
            }
          }

          //CATEGORY
          if (param.Equals("CATEGORY"))
          {
            listFelds.Add(new RevitObjects.GInfoFeld("CATEGORY", "Kategorie", "Category", "KATEGORIE", "STRING", 255, true, ffgkategory));
          }

          //ROOMKEY
          if (param.Equals("ROOMKEY"))
          {
            listFelds.Add(new RevitObjects.GInfoFeld("ROOMKEY", "Raumschlüssel Nutzart DIN 277", "Room key", "RAUMSCHLUESSEL_NUTZART_DIN_277", "STRING", 255, true, ffgDinRaumschluessel));
          }

          //TAXABILITY
          if (param.Equals("TAXABILITY"))
          {
            listFelds.Add(new RevitObjects.GInfoFeld("TAXABILITY", "Anrechenbarkeit", "Taxability", "ANRECHENBARKEIT", "STRING", 255, true, ffgAnrechenbarkeitStr));
          }

          //OCCUPANCY
          if (param.Equals("OCCUPANCY"))
          {
            listFelds.Add(new RevitObjects.GInfoFeld("OCCUPANCY", "Belegung", "Occupancy", "BELEGUNG", "STRING", 255, true, ffgTKokkupancy));
          }

          //DEPARTMENT
          if (param.Equals("DEPARTMENT"))
          {
            listFelds.Add(new RevitObjects.GInfoFeld("DEPARTMENT", "Abteilung", "Department", "ABTEILUNG", "STRING", 255, true, ffgTKkostendepartment));
          }

          //FINISH_BASE
          if (param.Equals("FINISH_BASE"))
          {
            listFelds.Add(new RevitObjects.GInfoFeld("FINISH_BASE", "Sockelleiste", "Finish base", "SOCKELLEISTE", "STRING", 255, true, ffgoFinishbasebf1));
          }

          //FINISH_CEILING
          if (param.Equals("FINISH_CEILING"))
          {
            listFelds.Add(new RevitObjects.GInfoFeld("FINISH_CEILING", "Deckenoberfläche", "Finish ceiling", "DECKENOBERFLAECHE", "STRING", 255, true, ffgoFinishceilingfloor));
          }

          //FINISH_WALL
          if (param.Equals("FINISH_WALL"))
          {
            listFelds.Add(new RevitObjects.GInfoFeld("FINISH_WALL", "Wandoberfläche", "Finish wall", "WANDOBERFLAECHE", "STRING", 255, true, rfbMaterialwall));
          }

          //FINISH_FLOOR
          if (param.Equals("FINISH_FLOOR"))
          {
            listFelds.Add(new RevitObjects.GInfoFeld("FINISH_FLOOR", "Fußboden", "Finish floor", "FUSSBODEN", "STRING", 255, true, rfbMaterialfloor));
          }

          //FACTOR_TAXABILITY
          if (param.Equals("FACTOR_TAXABILITY"))
          {
            listFelds.Add(new RevitObjects.GInfoFeld("FACTOR_TAXABILITY", "Faktor Anrechenbarkeit", "Factor taxability", "FAKTOR_ANRECHENBARKEIT", "DOUBLE", 0, true, FormatNumber(usedAreaAnrechenbarkeit)));
          }

          //PLASTER_DEDUCTION
          if (param.Equals("PLASTER_DEDUCTION"))
          {
            listFelds.Add(new RevitObjects.GInfoFeld("PLASTER_DEDUCTION", "Putzabzug", "Plaster deduction", "PUTZABZUG", "DOUBLE", 0, true, FormatNumber(usedAreaPutzabzug)));
          }

          //DEDUCTION
          if (param.Equals("DEDUCTION"))
          {
            listFelds.Add(new RevitObjects.GInfoFeld("DEDUCTION", "Schlüssel Putzabzug", "Deduction", "SCHLUESSEL_PUTZABZUG", "STRING", 255, true, ffgPutzabzugStr));
          }

          //DESIGN_OPTION
          if (param.Equals("DESIGN_OPTION"))
          {
            listFelds.Add(new RevitObjects.GInfoFeld("DESIGN_OPTION", "Entwurfsoption", "Design option", "ENTWURFSOPTION", "STRING", 255, true, designOption));
          }

          //PHASE
          if (param.Equals("PHASE"))
          {
            listFelds.Add(new RevitObjects.GInfoFeld("PHASE", "Phase", "Phase", "PHASE", "STRING", 255, true, phaseName));
          }
          
          //OK FFB
          if (param.Equals("OKFFB"))
          {
            listFelds.Add(new RevitObjects.GInfoFeld("OKFFB", "OK FFB", "OK FFB", "OK_FFB", "STRING", 255, true, okFFB));
          }
          
          //OK RFB
          if (param.Equals("OKRFB"))
          {
            listFelds.Add(new RevitObjects.GInfoFeld("OKRFB", "OK RFB", "OK RFB", "OK_RFB", "STRING", 255, true, okRFB));
          }

          //AREAOBJECT
          if (param.Equals("AREAOBJECT"))
          {
            // -1 means no area relation. It is sent both when the lookup finds nothing and when
            // the room has no point location, and each case writes its own log line.
            int areaObjId = -1;
            if (hasLocation)
            {
              areaObjId = GetAreaObjectID(m_revit, result);
              if (areaObjId == -1)
              {
                RevitTCPServerPlugin.Log("Element has no area relation: " + element.Id.IntegerValue);
              }
            }
            else
            {
              RevitTCPServerPlugin.Log("Element has no valid location, thus no area relation: " + element.Id.IntegerValue);
            }
            listFelds.Add(new RevitObjects.GInfoFeld("AREAOBJECT", "FlächenID", "Area ID", "AREAOBJECT", "INTEGER", 0, false, areaObjId.ToString()));
          }

          //TOUCHING_WALLS
          if (param.Equals("TOUCHING_WALLS"))
          {
            // The touching walls come back as a collection, which GetList flattens into the single
            // string value of the field.
            var ret = RevitTCPServerPlugin.GetTouchingWalls(m_revit, (element as Room));
            listFelds.Add(new RevitObjects.GInfoFeld("TOUCHING_WALLS", "Angrenzende Waende", "Touching walls", "ANGRENZENDEWAENDE", "STRING", 255, true, RevitTCPServerPlugin.GetList(ref ret)));
          }

          //BBOX_HEIGHT
          if (param.Equals("BBOX_HEIGHT"))
          {
            listFelds.Add(GetBoundingBoxHeightField(element));
          }
        }
        else
        {
          // Keys outside the fixed room set are resolved by parameter name. A null result, meaning
          // the read failed and was already logged, is skipped.
          var field = GetGInfoFieldAndValueByParameter(element, param);
          if (field != null)
          {
            listFelds.Add(field);
          }
        }
      }
      // The building field is appended after the loop whatever was requested, so it is always the
      // last entry.
      listFelds.Add(new RevitObjects.GInfoFeld("BUILDING", "Gebäude", "Building", "BUILDING", "INTEGER", 0, true, m_currentBuildingID.ToString()));
      if (listFelds.Count > 0)
      {
        cadObject.parameters = new RevitObjects.GInfoFeld[listFelds.Count];
        cadObject.parameters = listFelds.ToArray();
      }
      return cadObject;
    }


    #region PARAMETER GETTERS

    /// <summary>
    /// Strips the unit from a Revit value string. If the text has a space, everything from the
    /// first space on is dropped, so "12.50 m²" becomes "12.50". Without a space, any "€" and "%"
    /// characters are removed, so "15%" becomes "15". A null input would throw at IndexOf.
    /// </summary>
    private string GetValueStringWithoutUnits(string str)
    {
      string ret = "";
      int firstSpace = str.IndexOf(" ");
      if (firstSpace < 0)
      {
        ret = str;
        if (ret.IndexOf("€") > -1)
        {
          ret = ret.Replace("€", "");
        }
        if (ret.IndexOf("%") > -1)
        {
          ret = ret.Replace("%", "");
        }
      }
      else
      {
        ret = str.Substring(0, firstSpace);
      }
      return ret;
    }
	
	/// <summary>
	/// Converts a parameter to text by its storage type. canGet reports whether a value could be
	/// produced, and it is false for StorageType.None, for a null element id and for any exception
	/// while reading a double. On failure the returned string is "" and the error is logged.
	/// </summary>
	private string GetParamValueAsString(Parameter userParameter, out bool canGet)
    {
      canGet = true;
      string paramValueAsString = "";
      Element element2 = userParameter.Element;
      StorageType storageType = userParameter.StorageType;
      switch (storageType)
      {
        case StorageType.ElementId:
          {
            ElementId eid = userParameter.AsElementId();
            if (eid != null)
            {
              // Element-id parameters are reported as the referenced element's name. The name is
              // "" if nothing is found, and canGet stays true in that case.
              paramValueAsString = GetNameFromReferencedObject(eid);
            }
            else
            {
              canGet = false;
            }
          }
          break;
        case StorageType.Integer:
          // Both branches emit the raw integer, so Yes/No parameters come out as "0" or "1".
          if (userParameter.Definition.ParameterType == ParameterType.YesNo)
          {
            paramValueAsString = userParameter.AsInteger().ToString();
          }
          else
          {
            paramValueAsString = userParameter.AsInteger().ToString();
          }
          break;
        case StorageType.Double:
          {
            ParameterType ptype = userParameter.Definition.ParameterType;
            switch (ptype)
            {
              // Number, angle and slope values are written as the raw internal double using the
              // current culture's number format. Angles therefore stay in radians.
              case ParameterType.Number:
              case ParameterType.Angle:
              case ParameterType.Slope:
                try
                {
                  double asDouble2 = userParameter.AsDouble();
                  paramValueAsString = asDouble2.ToString();
                }
                catch (System.Exception ex2)
                {
                  RevitTCPServerPlugin.Log("Error", ex2);
                  canGet = false;
                }
                break;
              default:
                try
                {
                  // All other double types use the display string, so they follow the project's
                  // display units with the unit text removed.
                  paramValueAsString = GetValueStringWithoutUnits(userParameter.AsValueString());
                }
                catch (System.Exception ex)
                {
                  RevitTCPServerPlugin.Log("Error", ex);
                  canGet = false;
                }
                break;
            }
            break;
          }
        case StorageType.String:
          paramValueAsString = userParameter.AsString();
          break;
        default:
          canGet = false;
          break;
      }
      return paramValueAsString;
    }

    /// <summary>
    /// For example, 180 degrees gives π.
    /// </summary>
    private double DegreesToRadians(double degrees) //Конвертация градусов в радианы
    {
      return degrees * Math.PI / 180;
    }
    /// <summary>
    /// Spherical law of cosines. U is read as latitude and V as longitude, both in degrees. The
    /// central angle is scaled by 40024*1000/(2π) metres per radian. For example, two equator
    /// points 1° apart give an arc of π/180, which is about 111178 m.
    /// </summary>
    public double GetDistanceInMetersBetweenLocationsInDegrees(UV location1, UV location2)
    {
      double RADIUS_EARTH_METER = 40024;
      double distanceInMeters = 0;

      double phi1 = DegreesToRadians(location1.U); //lat1
      double lambda1 = DegreesToRadians(location1.V); //lon1

      double phi2 = DegreesToRadians(location2.U); //lat2
      double lambda2 = DegreesToRadians(location2.V); //lon2

      double deltaLambda = Math.Abs(lambda1 - lambda2); //разность долгот

      // Folds the longitude difference into 0..π so the shorter way round the sphere is measured.
      if (deltaLambda > Math.PI)
        deltaLambda = 2 * Math.PI - deltaLambda;

      double arc = Math.Acos(Math.Sin(phi2) * Math.Sin(phi1) + Math.Cos(phi2) * Math.Cos(phi1) * Math.Cos(deltaLambda));//Длина дуги между двумя точками на сфере

      distanceInMeters = RADIUS_EARTH_METER * 1000 * arc / (2 * Math.PI);//Determination of the length of a spherical distance along an arc in meters

      return distanceInMeters;
    }

    private XYZ GetCoords(XYZ source, double dx, double dy)
    {
      XYZ result = new XYZ();

      double new_latitude = 0;
      double new_longitude = 0;

      double dikrlat = source.X / 360;//width
      double dikrlon = source.Y / 90;//long

      return new XYZ(new_latitude, new_longitude, source.Z);
    }

    /// <summary>
    /// Builds a "lat / lon / elevation m" text for an element. It takes the site latitude and
    /// longitude and adds the element's position, transformed by m_globalTransform, as a linear
    /// offset in degrees. Elements whose position cannot be found are placed at the origin, so they
    /// get the bare site coordinates and 0 m elevation.
    /// </summary>
    private string GetGPSCoordsFromElement(Element element)
    {
      double RADIUS_EARTH_METER = 40024;
      int ngarrasCoordsFormat = 8;
      XYZ refElLoc = m_revit.Application.Create.NewXYZ(0, 0, 0);
      string res = "";
      if (element.Location != null)
      {
        // A point location is used directly. A curve location uses its midpoint, because
        // Evaluate(0.5, true) takes a normalized parameter.
        LocationPoint locPoint = element.Location as LocationPoint;
        if (locPoint != null)
        {
          refElLoc = m_globalTransform.OfPoint(locPoint.Point);
        }
        else
        {
          LocationCurve lc = element.Location as LocationCurve;
          if (lc != null)
          {
            refElLoc = m_globalTransform.OfPoint(lc.Curve.Evaluate(0.5, true));
          }
        }
      }
      else
      {
        // Only elements with no Location at all are tried as curtain panels, using the origin of
        // their transform.
        var panel = element as Autodesk.Revit.DB.Panel;
        if (panel != null)
        {
          if(panel.Transform != null)
            refElLoc = m_globalTransform.OfPoint(panel.Transform.Origin);
        }
      }

      ProjectLocation actPrLoc = element.Document.ActiveProjectLocation;
      SiteLocation actSitePos = RevitTCPServerPlugin.GetSiteLocation(actPrLoc);
      // SiteLocation stores latitude and longitude in radians, so they are converted to degrees
      // here.
      double lat = actSitePos.Latitude / Math.PI * 180; //Широта
      double lon = actSitePos.Longitude / Math.PI * 180; //Долгота
      ProjectPosition actProjectPos = (element.Document.ActiveProjectLocation).get_ProjectPosition(XYZ.Zero);

      // The offset in feet becomes metres and is then a fraction of 40024 km times 360 degrees.
      // For example, X = 1000 ft gives 304.8 m, which is about 0.0027415° added to the longitude.
      lon = lon + refElLoc.X * 0.3048 / (RADIUS_EARTH_METER * 1000) * 360;
      lat = lat + refElLoc.Y * 0.3048 / (RADIUS_EARTH_METER * 1000) * 360;
      double ele = refElLoc.Z * 0.3048;

      string posws = "";
      string poslat = "";
      // Negative values are printed as positive with W or S, and non-negative ones with E or N,
      // each to 8 digits.
      if (lon < 0)
      {
        posws = RevitTCPServerPlugin.Format(-lon, ngarrasCoordsFormat) + "W";
      }
      else
      {
        posws = RevitTCPServerPlugin.Format(lon, ngarrasCoordsFormat) + "E";
      }

      if (lat < 0)
      {
        poslat = RevitTCPServerPlugin.Format(-lat, ngarrasCoordsFormat) + "S";
      }
      else
      {
        poslat = RevitTCPServerPlugin.Format(lat, ngarrasCoordsFormat) + "N";
      }

      res = poslat + " / " + posws + " / " + RevitTCPServerPlugin.Format(ele, 4) + " m";
      return res;
    }
    #endregion

    #region FamilyName

    /// <summary>
    /// Reads the "Familienname" text, first from the instance and then from the element's type. A
    /// parameter counts only if it is writable, has a value, stores a string and is non-empty.
    /// Returns "" when neither source qualifies.
    /// </summary>
    private string GetFamilyNameUserParam(Element e)
    {
      Document doc = RevitTCPServerPlugin.GetDocument(e);
      string res = "";
      String srcName = "Familienname";
      // find in elem
      Parameter param = e.get_Parameter(srcName);
      if (param != null && !param.IsReadOnly)
      {
        bool hasVal = true;
        hasVal = param.HasValue;
        if (hasVal)
        {
          if (param.StorageType == StorageType.String)
          {
            string val = param.AsString();
            if (!string.IsNullOrEmpty(val))
            {
              res = val;
            }
          }
        }
      }
      // The type is searched only when the instance gave nothing. If several type parameters share
      // the name, the last qualifying one wins.
      if (string.IsNullOrEmpty(res))
      {
        // find in type
        Element type = RevitTCPServerPlugin.GetElement(doc, e.GetTypeId());
        if (type != null)
        {
          foreach (Parameter p in type.Parameters)
          {
            if (p.Definition.Name == srcName)
            {
              if (!p.IsReadOnly)
              {
                bool hasVal = true;
                hasVal = p.HasValue;
                if (hasVal)
                {
                  if (p.StorageType == StorageType.String)
                  {
                    string val = p.AsString();
                    if (!string.IsNullOrEmpty(val))
                    {
                      res = val;
                    }
                  }
                }
              }
            }
          }
        }
      }
      return res;
    }
    #endregion

    #region GINFO PARAMS

    /// <summary>
    /// Maps a non-room key to a field. "GPS" and "Familienname" are computed specially, and any
    /// other key is read as an instance parameter, falling back to the type parameter. The field
    /// key is the request upper-cased and the column name is the parameter's own definition name.
    /// Any failure is logged and null is returned, and the caller drops null results.
    /// </summary>
    private RevitObjects.GInfoFeld GetGInfoFieldAndValueByParameter(Element element, string currentParameter)
    {
      if (currentParameter == "GPS")
      {
        string res = GetGPSCoordsFromElement(element);
        return new RevitObjects.GInfoFeld("GPS", "", "", "GPS", "STRING", 255, true, res);
      }
      if (currentParameter == "Familienname")
      {
        string resin = GetFamilyNameUserParam(element);
        return new RevitObjects.GInfoFeld("FAMILIENNAME", "Familienname", "Family Name", "FAMILIENNAME", "STRING", 255, false, resin);
      }
      bool canGetParameter = false;
      Parameter param = element.get_Parameter(currentParameter);
      if (param != null)
      {
        string value_string = GetParamValueAsString(param, out canGetParameter);
        // Only string fields get a maximum length of 255; all others use 0.
        int max_length = 0;
        if (param.StorageType == StorageType.String)
        {
          max_length = 255;
        }
        string param_value_type = GetGInfoParamType(param.Definition, param.StorageType);
        if (canGetParameter)
        {
          bool readOnly = false;
          readOnly = param.IsReadOnly;
          return new RevitObjects.GInfoFeld(currentParameter.ToUpper(), "", "", param.Definition.Name, param_value_type, max_length, readOnly, value_string);
        }
        else
        {
          // The failure is recorded as an instance parameter (false). The code then falls through
          // to the general error log below and returns null.
          LogSyncFromRevit(element, param.Definition.Name, false);
        }
      }
      else if (element.GetTypeId() != ElementId.InvalidElementId)
      {
        // The instance lacks the parameter, so the element's type is searched by the same name.
        param = RevitTCPServerPlugin.GetElement(element.Document, element.GetTypeId()).get_Parameter(currentParameter);
        if (param != null)
        {
          string value_string = GetParamValueAsString(param, out canGetParameter);
          int max_length = 0;
          if (param.StorageType == StorageType.String)
          {
            max_length = 255;
          }
          string param_value_type = GetGInfoParamType(param.Definition, param.StorageType);
          if (canGetParameter)
          {
            bool readOnly = false;
            readOnly = param.IsReadOnly;
            return new RevitObjects.GInfoFeld(currentParameter.ToUpper(), "", "", param.Definition.Name, param_value_type, max_length, readOnly, value_string);
          }
          else
          {
            LogSyncFromRevit(element, param.Definition.Name, true);
          }
        }
      }
      else
      {
        // Reached when the element has no type, and this case is reported as a type parameter
        // (true).
        LogSyncFromRevit(element, currentParameter, true);
      }
      // Both branches log the same failure. The element name is left out when it is null.
      if (element.Name == null)
      {
        RevitTCPServerPlugin.Log("Error", new Exception("Cannot get GInfoField And Value By Parameter, element ID: " + element.Id.IntegerValue + ", param name: " + currentParameter));
      }
      else
      {
        RevitTCPServerPlugin.Log("Error", new Exception("Cannot get GInfoField And Value By Parameter, element: " + element.Name + ", ID: " + element.Id.IntegerValue + ", param name: " + currentParameter));
      }
      return null;
    }

    /// <summary>
    /// Records one unreadable parameter as a one-element ErrorMessage appended to the shared static
    /// RevitTCPServerPlugin.errorMessages list. The list therefore grows by one entry per failure.
    /// isTypeParam states whether the read was on the type rather than the instance.
    /// </summary>
    private void LogSyncFromRevit(Element elem, string parameterName, bool isTypeParam)
    {
      // The message text means "Parameter could not be read."
      RevitObjects.ErrorMessage errorMsg = new RevitObjects.ErrorMessage("Parameter konnte nicht gelesen werden.");
      List<RevitObjects.ErrorElement> errElements = new List<RevitObjects.ErrorElement>();
      var elErr = new RevitObjects.ErrorElement(elem.Id.IntegerValue.ToString(), elem.Name, parameterName, isTypeParam);
      errElements.Add(elErr);
      if (errElements.Count > 0)
      {
        errorMsg.elements = new RevitObjects.ErrorElement[errElements.Count];
        errorMsg.elements = errElements.ToArray();
      }
      RevitTCPServerPlugin.errorMessages.Add(errorMsg);
    }
    #endregion

    #region GET VALUES FROM PARAMETER

    /// <summary>
    /// Resolves an element id in the active document to its name. It returns "" rather than null
    /// when the element is missing or unnamed.
    /// </summary>
    private string GetNameFromReferencedObject(ElementId eid)
    {
      Element el = RevitTCPServerPlugin.GetElement(m_revit.ActiveUIDocument.Document, eid);
      if (el != null)
      {
        if (el.Name != null)
        {
          return el.Name;
        }
      }
      return "";
    }

    /// <summary>
    /// Returns the first parameter whose upper-cased definition name equals cadProperty.
    /// cadProperty itself is not upper-cased, so only an already upper-case argument can match, and
    /// null is returned when nothing matches.
    /// </summary>
    private Parameter GetParameterByName(Element element, string cadProperty)
    {
      foreach (Parameter param in element.Parameters)
      {
        if (param.Definition.Name.ToUpper().Equals(cadProperty))
        {
          return param;
        }
      }
      return null;
    }
    #endregion
  }
}
