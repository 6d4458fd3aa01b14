/*
 * Holds an ordered list of GeoPoint vertices and converts it to and from flat coordinate arrays.
 * Input can be interleaved double radians or float degrees; output is float or double radians as
 * interleaved pairs, or float degrees or radians as 2-by-N arrays. The list passed in, or built by
 * a constructor, is the object's only state. getGeoPointList and getBaseContour share that list,
 * so edits made through either also change this contour.
 */
using System;
using System.Collections.Generic;

using brivodex.br.utils;

namespace brivodex.br.ge06.utils {
  public class BaseContour {
    protected List<GeoPoint> m_Contour = new List<GeoPoint>();
    public BaseContour() { }
    public BaseContour(List<GeoPoint> contour) {
      // Keeps the caller's list itself, not a copy, so later edits on either side are shared.
      m_Contour = contour;
    }

    public BaseContour(double[] crdsInRdn) {
      // Reads values two at a time; an odd final value is dropped because Length/2 truncates, so 5
      // values give 2 points.
      m_Contour = new List<GeoPoint>(crdsInRdn.Length/2);
      for (int i=0; i<crdsInRdn.Length/2; i++) {
        GeoPoint gp = GeoPoint.FromRadians(crdsInRdn[2 * i], crdsInRdn[2 * i + 1]);
        m_Contour.Add(gp);
      }
    }

    /// <summary>
    /// Flattens to longitude, latitude pairs in radians, so 3 points give 6 doubles.
    /// </summary>
    public double[] getGeoPointListInIDWMFormat() {
      double[] pts = new double[2 * m_Contour.Count];
      int i = 0;
      foreach (var gp in m_Contour) {
        pts[i++] = gp.LongitudeAsRadians;
        pts[i++] = gp.LatitudeAsRadians;
      }
      return pts;
    }

    public BaseContour(float[] crds) {
      m_Contour = new List<GeoPoint>(crds.Length / 2);
      for (int i = 0; i < crds.Length / 2; i++) {
        GeoPoint gp = GeoPoint.FromDegrees((double)crds[2 * i], (double)crds[2 * i + 1]);
        m_Contour.Add(gp);
      }
    }

    public float[] CRD_FOR_IDWM {
      get {
        float[] pts = new float[2 * m_Contour.Count];
        int i = 0;
        foreach (var gp in m_Contour) {
          pts[i++] = (float)gp.LongitudeAsRadians;
          pts[i++] = (float)gp.LatitudeAsRadians;
        }
        return pts;
      }
    }
    public List<GeoPoint> getGeoPointList() {
      return m_Contour;
    }

    public BaseContour getBaseContour() {
      return new BaseContour(m_Contour);
    }

    public BaseContour getBaseContourInRadians() {
      return new BaseContour(this.getListInRadians());
    }

    /// <summary>
    /// Copies the elements into a new list without converting units; only the list is new, not the
    /// points.
    /// </summary>
    public List<GeoPoint> getListInRadians() {
      List<GeoPoint> toRet = new List<GeoPoint>();
      for (int i = 0; i < m_Contour.Count; i++) {
        GeoPoint gp = m_Contour[i];
        toRet.Add(gp);
      }

      return toRet;
    }

    public int getNumberOfPoint() {
      return m_Contour.Count;
    }

    public void addPoint(GeoPoint geo_pt) {
      m_Contour.Add(geo_pt);
    }
    public GeoPoint getAt(int index) {
      return m_Contour[index];
    }

    public System.Array getArrayForIDWMInDeg() {
      int size = this.getNumberOfPoint();
      // Row 0 holds longitudes and row 1 latitudes, with one column per point.
      System.Array arr = System.Array.CreateInstance(typeof(float), 2, size);
      for (int i = 0; i < size; i++) {
        float lon = (float)m_Contour[i].LongitudeAsDegrees;
        float lat = (float)m_Contour[i].LatitudeAsDegrees;
        arr.SetValue(lon, 0, i);
        arr.SetValue(lat, 1, i);
      }
      return arr;
    }

    public System.Array getArrayForIDWMInRad() {
      int size = this.getNumberOfPoint();
      System.Array arr = System.Array.CreateInstance(typeof(float), 2, size);
      for (int i = 0; i < size; i++) {
        float lon = (float)m_Contour[i].LongitudeAsRadians;
        float lat = (float)m_Contour[i].LatitudeAsRadians;
        arr.SetValue(lon, 0, i);
        arr.SetValue(lat, 1, i);
      }
      return arr;
    }

  }
}
