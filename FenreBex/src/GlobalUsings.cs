// The object models FenreBex hands out by window handle: Excel's (callers write Excel.Window) and
// Acrobat's (AcrobatAccessLib) come from their stand-ins in stubs/.
global using Excel = Microsoft.Office.Interop.Excel;
