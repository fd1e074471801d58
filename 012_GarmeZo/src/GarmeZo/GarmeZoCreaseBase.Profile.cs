namespace GarmeZo
{
  public partial class GarmeZoCreaseBase
  {
    /// <summary>
    /// Kopie des Knicks: a new crease of the base kind with the same values (CopyValues); the
    /// section a caller adds it to becomes its parent.
    /// </summary>
    public virtual GarmeZoCreaseBase Clone()
    {
      GarmeZoCreaseBase crease = new GarmeZoCreaseBase();
      CopyValues(crease, this);
      crease.m_dOverhang = this.m_dOverhang;
      return (crease);
    }

    /// <summary>
    /// Fills the native profile (WAPI_PROFILE) of the C++ roof module: a plain crease (type 0)
    /// with its pitch, height, width and overhang. Dormer creases write their own type over it.
    /// </summary>
    public virtual unsafe void CopyValuesToCPP(void* pWAPI_PROFILE_ptr)
    {
      WAPI_PROFILE* profile = (WAPI_PROFILE*)pWAPI_PROFILE_ptr;
      profile->BezugsTyp = 0;
      profile->StartWinkelLibre = this.m_dPitch;
      profile->EndWinkelLibre = this.m_dPitch;
      profile->DachhoeheLibre = this.mPos.y;
      profile->PlattenbreiteLibre = this.m_dWidth;
      profile->DachhoeheTraufseite = this.EavesHeight;
      profile->OverhangLibre = this.m_dOverhang;
      profile->Parameter = this.m_bManuel ? 1 : 0;
      *(int*)((byte*)pWAPI_PROFILE_ptr + 252) = 1; // m_iTypDach
      *(int*)((byte*)pWAPI_PROFILE_ptr + 260) = 1; // m_iTypus
    }
  }
}
