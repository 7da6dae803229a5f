namespace modemControl
{
    /// <summary>
    /// What DeviceManager.DialUp did. SUCCEEDED only means the dial was started.
    /// </summary>
    public enum DIAL_RESULT
    {
        SUCCEEDED,
        FAILED,
        POWER_OFF,
        SIM_NOT_INSERTED,
        SIM_PIN,
        SIM_PUK,
        SIM_NOT_READY,
        INI_FILE_AND_ENTRY_NAME_NOT_FOUND,
    }
}
