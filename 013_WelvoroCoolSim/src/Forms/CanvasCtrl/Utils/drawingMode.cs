/*
 * Names sixteen binary raster operations with the values 1 to 16, each with its operand formula in
 * a trailing comment.
 */
namespace Welvoro.CoolSim.Forms.CanvasCtrl.Utils
{
    public enum drawingMode
    {
        R2_BLACK = 1,           /* 0       */
        R2_NOTMERGEPEN = 2,     /* DPon    */
        R2_MASKNOTPEN = 3,      /* DPna    */
        R2_NOTCOPYPEN = 4,      /* PN      */
        R2_MASKPENNOT = 5,      /* PDna    */
        R2_NOT = 6,             /* Dn      */
        R2_XORPEN = 7,          /* DPx     */
        R2_NOTMASKPEN = 8,      /* DPan    */
        R2_MASKPEN = 9,         /* DPa     */
        R2_NOTXORPEN = 10,      /* DPxn    */
        R2_NOP = 11,            /* D       */
        R2_MERGENOTPEN = 12,    /* DPno    */
        R2_COPYPEN = 13,        /*  P      */
        R2_MERGEPENNOT = 14,    /* PDno    */
        R2_MERGEPEN = 15,       /* DPo     */
        R2_WHITE = 16,          /* 1       */
        /// <summary>
        /// R2_LAST shares the value 16 with R2_WHITE, which marks the top of the range. Because two
        /// names sit on one value, ToString on 16 may return either name. No member has the value
        /// 0, so default(drawingMode) matches no name.
        /// </summary>
        R2_LAST = 16
    }
}
