/*
 * Passes six recordset events on to .NET delegates: FieldChange, Move, AddNew, Delete,
 * QueryFinished and Reset. Each method hands its integer arguments, unchanged, to the matching
 * delegate field and does nothing when that field is null. An instance with only some fields set
 * therefore ignores the other events.
 */
namespace zenvoRia
{
    /// <summary>
    /// ClassInterface None stops COM from generating a class interface for this type, and FHidden
    /// hides it in type-library browsers.
    /// </summary>
    [System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden), System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public sealed class __cRecordset_SinkHelper : zenvoRia.__cRecordset
    {
        /// <summary>
        /// All delegates start null, so each event method does nothing until its field is assigned.
        /// </summary>
        internal __cRecordset_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_FieldChangeDelegate = null;
            this.m_MoveDelegate = null;
            this.m_AddNewDelegate = null;
            this.m_DeleteDelegate = null;
            this.m_QueryFinishedDelegate = null;
            this.m_ResetDelegate = null;
        }

        /// <summary>
        /// Index and HResult are passed through exactly as received. This class neither checks nor
        /// interprets them.
        /// </summary>
        public void FieldChange(int Index, int HResult)
        {
            if (this.m_FieldChangeDelegate != null)
            {
                this.m_FieldChangeDelegate(Index, HResult);
            }
        }

        public void Move(int Offset)
        {
            if (this.m_MoveDelegate != null)
            {
                this.m_MoveDelegate(Offset);
            }
        }

        public void AddNew(int HResult)
        {
            if (this.m_AddNewDelegate != null)
            {
                this.m_AddNewDelegate(HResult);
            }
        }

        public void Delete(int HResult)
        {
            if (this.m_DeleteDelegate != null)
            {
                this.m_DeleteDelegate(HResult);
            }
        }

        public void QueryFinished()
        {
            if (this.m_QueryFinishedDelegate != null)
            {
                this.m_QueryFinishedDelegate();
            }
        }

        public void Reset()
        {
            if (this.m_ResetDelegate != null)
            {
                this.m_ResetDelegate();
            }
        }

        public zenvoRia.__cRecordset_FieldChangeEventHandler m_FieldChangeDelegate;

        public zenvoRia.__cRecordset_MoveEventHandler m_MoveDelegate;

        public zenvoRia.__cRecordset_AddNewEventHandler m_AddNewDelegate;

        public zenvoRia.__cRecordset_DeleteEventHandler m_DeleteDelegate;

        public zenvoRia.__cRecordset_QueryFinishedEventHandler m_QueryFinishedDelegate;

        public zenvoRia.__cRecordset_ResetEventHandler m_ResetDelegate;

        /// <summary>
        /// Starts at 0, and no method of this class reads it.
        /// </summary>
        public int m_dwCookie;
    }
}
