/*
 * Declares the dual COM interface that KeyBdInterfaceControlClass implements, and calls on the
 * class reach the control through this member list. The member order must match the control's
 * vtable. The DispIds run consecutively from 1610809344 to 1610809365, one for each of the 22
 * members, and the hidden gap members are included in that count.
 */
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
using System;

namespace KeyBdInterface
{
    /// <summary>
    /// FDual lets clients bind either through the vtable or late through IDispatch. FHidden keeps
    /// the interface out of user-facing browsers, and FNonExtensible means its IDispatch accepts no
    /// members added at run time.
    /// </summary>
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [Guid("98B9F812-662B-4B6C-94FB-2874BAEC5043")]
    public interface _KeyBdInterfaceControl
    {
        /// <summary>
        /// Occupies the first slot and carries no FHidden flag, unlike the later gaps. Its position
        /// still holds every member after it in place.
        /// </summary>
        [DispId(1610809344)]
        void _VtblGap7_1();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809345)]
        void interpretADTTCommands([In][MarshalAs(UnmanagedType.BStr)] string psInput);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809346)]
        void interpretTXVZCommands([In, Out][MarshalAs(UnmanagedType.BStr)] ref string psInput);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809347)]
        void interpretPELCOCommands([In, Out][MarshalAs(UnmanagedType.BStr)] ref string psInput);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809348)]
        void showError([In, Out][MarshalAs(UnmanagedType.BStr)] ref string strFun, [In, Out][MarshalAs(UnmanagedType.BStr)] ref string strErr);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809349)]
        void initialize_KeyBdController([In, Out] ref short portNo, [In, Out] ref short piInterfaceTo, [In, Out] ref short baudRateBPS, [In, Out][MarshalAs(UnmanagedType.BStr)] ref string parity, [In, Out] ref short dataBits, [In, Out] ref short stopBit, [In, Out][MarshalAs(UnmanagedType.BStr)] ref string flowControl);

        /// <summary>
        /// Hidden member whose slot lies between initialize_KeyBdController and zoomIn_Selected.
        /// Removing it would move every later member up by one vtable entry, and calls bound
        /// through the vtable would reach the wrong method.
        /// </summary>
        [TypeLibFunc(TypeLibFuncFlags.FHidden)]
        [DispId(1610809350)]
        void _VtblGap9_1();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809351)]
        void zoomIn_Selected();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809352)]
        void zoomOut_Selected();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809353)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object stopAxisMove();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809354)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object makeHttpRequest([In, Out][MarshalAs(UnmanagedType.BStr)] ref string psUrl);

        /// <summary>
        /// First of five hidden gaps that together hold DispIds 1610809355 to 1610809359 and their
        /// matching vtable entries before setZerverInfo.
        /// </summary>
        [DispId(1610809355)]
        [TypeLibFunc(TypeLibFuncFlags.FHidden)]
        void _VtblGap10_1();

        [DispId(1610809356)]
        [TypeLibFunc(TypeLibFuncFlags.FHidden)]
        void _VtblGap11_1();

        [DispId(1610809357)]
        [TypeLibFunc(TypeLibFuncFlags.FHidden)]
        void _VtblGap12_1();

        [DispId(1610809358)]
        [TypeLibFunc(TypeLibFuncFlags.FHidden)]
        void _VtblGap13_1();

        [DispId(1610809359)]
        [TypeLibFunc(TypeLibFuncFlags.FHidden)]
        void _VtblGap14_1();

        /// <summary>
        /// The last two parameters are optional and default to false. The class declaration repeats
        /// these attributes, so both views of the method agree.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809360)]
        void setZerverInfo([In, Out][MarshalAs(UnmanagedType.BStr)] ref string psZerverIP, [In, Out] ref short piCamIndex, [In, Out][MarshalAs(UnmanagedType.BStr)] ref string psUsername, [In, Out][MarshalAs(UnmanagedType.BStr)] ref string psPassword, [Optional][DefaultParameterValue(false)][In, Out] ref bool pbPTZ, [Optional][DefaultParameterValue(false)][In, Out] ref bool pbIsAxis);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809361)]
        void clearZerverInfo();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809362)]
        void disconnectKeyBoard();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809363)]
        bool isCOMPortPresent();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809364)]
        bool isCOMPortUsed();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809365)]
        void stopAllPTZTimers();
    }
}
