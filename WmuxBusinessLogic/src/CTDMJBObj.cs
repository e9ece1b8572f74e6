/*
 * Keeps the TDM jitter buffer size together with its default, minimum and maximum. All four start
 * from the built-in 45, 45, 20 and 160 and are replaced as a group by InitData. A size written
 * through TdmJitterBufferSize goes to a separate desired value that the getter does not return.
 * Disposal only marks the object as disposed.
 */
using System;
using WmuxCommonCS;

namespace WmuxBusinessLogic
{
  public class CTDMJBObj : IDisposable
  {
    private bool m_disposed;
    private int m_tdmJitterBufferSize;
    private int m_tdmDesiredJitterBufferSize;
    private int m_tdmJitterBufferDefaultSize;
    private int m_tdmJitterBufferMinSize;
    private int m_tdmJitterBufferMaxSize;

    public const int TDM_JITTER_UNITS_DIVIDER = 10;
    public const int TDM_JB_DEFAULT_SIZE = 45;
    public const int TDM_JB_DEFAULT_MIN_SIZE = 20;
    public const int TDM_JB_DEFAULT_MAX_SIZE = 160;

    public CTDMJBObj()
    {
      try
      {
        m_tdmJitterBufferSize = TDM_JB_DEFAULT_SIZE;
        m_tdmJitterBufferDefaultSize = TDM_JB_DEFAULT_SIZE;
        m_tdmJitterBufferMinSize = TDM_JB_DEFAULT_MIN_SIZE;
        m_tdmJitterBufferMaxSize = TDM_JB_DEFAULT_MAX_SIZE;
      }
      catch (Exception e)
      {
        ErrorLogger.addToLog(e.StackTrace, e.Message);
      }
    }

    /// <summary>
    /// The finalizer takes the same path as Dispose, which only sets m_disposed, so the result is
    /// the same whether or not Dispose ran first.
    /// </summary>
    ~CTDMJBObj()
    {
      try
      {
        Dispose();
      }
      catch (Exception e)
      {
        ErrorLogger.addToLog(e.StackTrace, e.Message);
      }
    }

    public void Dispose()
    {
      Dispose(true);
    }

    protected virtual void Dispose(bool disposing)
    {
      try
      {
        if (!m_disposed)
        {
          m_disposed = true;
        }
      }
      catch (Exception e)
      {
        ErrorLogger.addToLog(e.StackTrace, e.Message);
      }
    }


    /// <summary>
    /// Overwrites all four values exactly as passed. After construction, this is the only way the
    /// size returned by TdmJitterBufferSize changes.
    /// </summary>
    public void InitData(int p_jbSize, int p_jbDefaultSize, int p_jbMinSize, int p_jbMaxSize)
    {

      m_tdmJitterBufferSize = p_jbSize;
      m_tdmJitterBufferDefaultSize = p_jbDefaultSize;
      m_tdmJitterBufferMinSize = p_jbMinSize;
      m_tdmJitterBufferMaxSize = p_jbMaxSize;
    }

    public int TdmJitterBufferSize
    {
      get
      {
        return m_tdmJitterBufferSize;
      }
      // Setting then reading returns the old size. For example, after construction, setting 60
      // leaves the getter at 45 until InitData supplies a new size.
      set
      {
        m_tdmDesiredJitterBufferSize = value;
      }
    }

    public int TdmJitterBufferDefaultSize
    {
      get
      {
        return m_tdmJitterBufferDefaultSize;
      }
    }

    public int TdmJitterBufferMinSize
    {
      get
      {
        return m_tdmJitterBufferMinSize;
      }
    }

    public int TdmJitterBufferMaxSize
    {
      get
      {
        return m_tdmJitterBufferMaxSize;
      }
    }


  }


}
