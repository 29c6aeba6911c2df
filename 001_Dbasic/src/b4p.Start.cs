/*
 * Startup, menu and button handlers, and orbit and sky-position math for the main form, all
 * sharing fields that hold numbers as strings formatted with cul and read back through ToNumber.
 * Controls are created by removing the old entry from htControls, constructing the new object,
 * adding it back, and registering its name in CEnhancedObject.htShemotAzamim. The stream key
 * "_main_c1" is used by several methods in turn, so each one closes and removes it before
 * returning. __main_getimage and __main_app_start recover from failures by saving their locals in
 * localVars, setting their err field and calling themselves again; the re-entry restores the
 * locals and skips the main body.
 */
namespace Dbasic
{
public partial class b4p
{
/// <summary>
/// Downloads the response for URL u into file f under b4pdir by copying 4096-byte chunks until a
/// read returns 0, and returns "" on success and after a handled failure.
/// </summary>
string __main_getimage(string var__main_u, string var__main_f)
{
// Held as a string so it can be saved into localVars by the catch and restored on re-entry.
string __local__main_count = "";
int __local_errPointer=0;
string EnhancedReturnString;
// On a failure after errPointer is set, the catch stores the state and calls this method again
// with err set to 1. The re-entry then closes the file and the response the failed download left
// open, skips the whole body and returns "", so a failed download ends quietly instead of showing
// an error.
try{
bool __local_resume=false;
// Only a re-entry from the catch takes this branch; a normal call sees err__main_getimage at 0.
if (err__main_getimage>0) {
__local__main_count=localVars[0];
if (err__main_getimage==1) {
err__main_getimage=0;
__local_resume=true;
if (htStreams.Contains("_main_c1")) {
((IStream)htStreams["_main_c1"]).Close();htStreams.Remove("_main_c1");
}
if (__main_response.Value!=null) {
__main_response.Close();
}
}}
if (!__local_resume) {
// Set before any step that can fail, so every failure in the body goes to the re-entry path and
// not to ShowError.
__local_errPointer=1;
htControls.Remove("__main_response");
__main_response= new HTTP.WebResponse();
htControls.Add("__main_response",__main_response);
if(!CEnhancedObject.htShemotAzamim.Contains(__main_response)){CEnhancedObject.htShemotAzamim.Add(__main_response,"__main_response");}
htControls.Remove("__main_request");
__main_request= new HTTP.WebRequest(var__main_u);
htControls.Add("__main_request",__main_request);
if(!CEnhancedObject.htShemotAzamim.Contains(__main_request)){CEnhancedObject.htShemotAzamim.Add(__main_request,"__main_request");}
__main_request.TimeOut=240000;
__main_response.Value=__main_request.GetResponse();
htControls.Remove("__main_reader");
__main_reader= new BinaryFile.BinaryFile(__main_response.GetStream(), true);
htControls.Add("__main_reader",__main_reader);
if(!CEnhancedObject.htShemotAzamim.Contains(__main_reader)){CEnhancedObject.htShemotAzamim.Add(__main_reader,"__main_reader");}
// FileMode.Create truncates an existing file of the same name, so a failed download leaves a
// partial file behind rather than the old one.
htStreams.Add("_main_c1",new CStreamRandom(System.IO.Path.Combine(b4pdir, var__main_f),System.IO.FileMode.Create, System.IO.FileAccess.ReadWrite));
htControls.Remove("__main_writer");
__main_writer= new BinaryFile.BinaryFile((System.IO.Stream)htStreams["_main_c1"],false);
htControls.Add("__main_writer",__main_writer);
if(!CEnhancedObject.htShemotAzamim.Contains(__main_writer)){CEnhancedObject.htShemotAzamim.Add(__main_writer,"__main_writer");}
var__main_buffer=new byte[4096];
// ReadBytes returns how many bytes it filled; the count goes through a cul string and back through
// ToNumber for the loop test.
__local__main_count=__main_reader.ReadBytes((byte[])var__main_buffer, 4096).ToString(cul);
while (ToNumber(__local__main_count)>0d) {
// Only count bytes are written, so a short last chunk, for example 1000 of 4096, does not write
// the stale tail of the buffer.
__main_writer.WriteBytes((byte[])var__main_buffer, 0, (int)ToNumber(__local__main_count));
__local__main_count=__main_reader.ReadBytes((byte[])var__main_buffer, 4096).ToString(cul);
}
// Closing and removing the entry frees the "_main_c1" key for the next method that adds a stream
// under it.
if (htStreams.Contains("_main_c1")) {
((IStream)htStreams["_main_c1"]).Close();htStreams.Remove("_main_c1");
System.GC.Collect();
}
__main_response.Close();
}
EnhancedReturnString = "";
}
catch (System.Exception e){
// On the re-entry call this local is still 0, so an exception in the cleanup goes to ShowError
// instead of recursing again.
if (__local_errPointer>0){
lastError=e;
err__main_getimage=__local_errPointer;
localVars=new string[]{__local__main_count};
EnhancedReturnString=__main_getimage(var__main_u,var__main_f);
}
else {
ShowError(e, "__main_getimage");
EnhancedReturnString = "";
}
}
return EnhancedReturnString;
}
/// <summary>
/// Sets the view radius to the closest orbital distance a·(1−e); for a = 1 and e = 0.2 that is 0.8,
/// and the label moves to x = 0.
/// </summary>
string __main_buttexoperi_click(){
try{
__main_labwhich.Left=0;
var__main_rv_s=(ToNumber(var__main_p_a) * (1d - ToNumber(var__main_p_e))).ToString(cul);
__main_drawview();
}
catch (System.Exception e){
ShowError(e, "__main_buttexoperi_click");
}
return "";}
/// <summary>
/// Angle of x over y in radians, adjusted by quadrant using the stored constants var__main_pi and
/// var__main_pi2.
/// </summary>
string __main_atnq(string var__main_x, string var__main_y){
var var__main_ret="";
string __local__main_atnq="";
try{
// Dividing doubles never throws here: y = 0 gives ±Infinity and Atan returns ±π/2, while x = y = 0
// gives NaN.
__local__main_atnq=System.Math.Atan(ToNumber(var__main_x) / ToNumber(var__main_y)).ToString(cul);
// For y < 0 the result of Atan, which lies between −π/2 and π/2, is shifted by var__main_pi; for x
// = 1 and y = −1, Atan gives −0.785 before the shift.
if (ToNumber(var__main_y)<0d) {
__local__main_atnq=(ToNumber(__local__main_atnq) + ToNumber(var__main_pi)).ToString(cul);
}
// Only when y > 0 and x < 0 is var__main_pi2 added; y = 0 gets no adjustment.
if (ToNumber(var__main_y)>0d) {
if (ToNumber(var__main_x)<0d) {
__local__main_atnq=(ToNumber(__local__main_atnq) + ToNumber(var__main_pi2)).ToString(cul);
}}
var__main_ret=__local__main_atnq;
}
catch (System.Exception e){
ShowError(e, "__main_atnq");
}
return var__main_ret;}
string __main_mnubacklight_click(){
try{
// Flips the string flag; any value other than "true" counts as false and becomes "true".
// bool.ToString gives "True", hence the lowercasing.
var__main_backlight=(!(var__main_backlight.ToLower(cul)=="true")).ToString(cul).ToLower(cul);
if (var__main_backlight.ToLower(cul)=="true") {
__main_hard.BackLightOn();
}
else {
__main_hard.BackLightNormal();
}
__main_mnubacklight.Checked=bool.Parse(var__main_backlight.ToLower(cul));
}
catch (System.Exception e){
ShowError(e, "__main_mnubacklight_click");
}
return "";}
string __main_mnugraph_click(){
try{
// The menu item reuses the graph button handler.
__main_buttexograph_click();
return "";
}
catch (System.Exception e){
ShowError(e, "__main_mnugraph_click");
return "";
}
}
string __main_mnusavegskyplacemark_click(){
try{
// The menu item calls __main_generategsky with "0".
__main_generategsky("0");
return "";
}
catch (System.Exception e){
ShowError(e, "__main_mnusavegskyplacemark_click");
return "";
}
}
/// <summary>
/// Takes r and d in radians and writes the results to the fields var__main_az and var__main_ho; the
/// return value is always "".
/// </summary>
string __main_azimuth(string var__main_r, string var__main_d){
var var__main_ret="";
string __local__main_ho="";
string __local__main_t="";
string __local__main_gx="";
try{
// The local ho is separate from the field var__main_ho assigned below; var__main_gb is the
// latitude in radians set by __main_computelocation.
__local__main_ho=(0d - System.Math.Cos(ToNumber(var__main_d)) * System.Math.Sin(ToNumber(var__main_sl) - ToNumber(var__main_r))).ToString(cul);
__local__main_gx=(System.Math.Sin(ToNumber(var__main_d)) * System.Math.Cos(ToNumber(var__main_gb)) - System.Math.Cos(ToNumber(var__main_d)) * System.Math.Cos(ToNumber(var__main_sl) - ToNumber(var__main_r)) * System.Math.Sin(ToNumber(var__main_gb))).ToString(cul);
__local__main_t=(System.Math.Sin(ToNumber(var__main_d)) * System.Math.Sin(ToNumber(var__main_gb)) + System.Math.Cos(ToNumber(var__main_d)) * System.Math.Cos(ToNumber(var__main_sl) - ToNumber(var__main_r)) * System.Math.Cos(ToNumber(var__main_gb))).ToString(cul);
// __main_atnq picks the quadrant from the signs of the two horizontal components.
var__main_az=__main_atnq(__local__main_ho, __local__main_gx);
// The altitude comes from the vertical component t over the horizontal length; with both
// horizontal parts 0 the division gives ±Infinity and Atan returns ±π/2.
var__main_ho=System.Math.Atan(ToNumber(__local__main_t) / System.Math.Sqrt(ToNumber(__local__main_ho) * ToNumber(__local__main_ho) + ToNumber(__local__main_gx) * ToNumber(__local__main_gx))).ToString(cul);
var__main_ret="";
}
catch (System.Exception e){
ShowError(e, "__main_azimuth");
}
return var__main_ret;}
string __main_buttexosemi_click(){
try{
// Shows the semi-major axis itself as the view radius, with the label at x = 80.
__main_labwhich.Left=80;
var__main_rv_s=var__main_p_a;
__main_drawview();
return "";
}
catch (System.Exception e){
ShowError(e, "__main_buttexosemi_click");
return "";
}
}
/// <summary>
/// Answering No sets cancelClose, which keeps the form open, and nothing is saved.
/// </summary>
string __main_exitprogram(){
try{
if (System.Windows.Forms.MessageBox.Show("Sure to close Keigai?", " Confirmation", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question, System.Windows.Forms.MessageBoxDefaultButton.Button1) == System.Windows.Forms.DialogResult.No) {
__main_frmexo.cancelClose=true;
return "";
}
// Runs only after Yes; settings are saved before the path is registered.
__main_saveinifile();
__main_registerpath();
__main_hard.GCCollect();
return "";
}
catch (System.Exception e){
ShowError(e, "__main_exitprogram");
return "";
}
}
string __main_field2lightyears(string var__main_x, string var__main_y){
var var__main_ret="";
try{
// Multiplies x by y and divides by var__main_rad, the same divisor __main_computelocation uses to
// turn degrees into radians, then rounds to one decimal.
var__main_ret=System.Math.Round(ToNumber(var__main_x) * ToNumber(var__main_y) / ToNumber(var__main_rad), 1).ToString(cul);
}
catch (System.Exception e){
ShowError(e, "__main_field2lightyears");
}
return var__main_ret;}
string __main_savecurrentcount(){
try{
// With false as the append flag the file is overwritten. If "_main_c1" were still registered, this
// Add would throw and ShowError would report it.
htStreams.Add("_main_c1",new CStreamWriter(System.IO.Path.Combine(b4pdir, "lpcur.ini"), false, System.Text.Encoding.UTF8));
((System.IO.StreamWriter)htStreams["_main_c1"]).WriteLine(var__main_pc[0] + "," + var__main_pc[1] + "," + var__main_pc[2] + "," + var__main_pc[3] + "," + var__main_pc[4] + "," + var__main_pc[5] + "," + var__main_pc[6] + "," + var__main_pc[7]);
if (htStreams.Contains("_main_c1")) {
((IStream)htStreams["_main_c1"]).Close();htStreams.Remove("_main_c1");
System.GC.Collect();
}
return "";
}
catch (System.Exception e){
ShowError(e, "__main_savecurrentcount");
return "";
}
}
/// <summary>
/// Builds the controls, loads the database, restores the saved location from keigai.ini, then
/// computes location, data and image.
/// </summary>
string __main_app_start(){
string __local__main_s0="";
string __local__main_s1="";
string __local__main_s2="";
string __local__main_s3="";
string __local__main_s4="";
string __local__main_s5="";
string __local__main_s6="";
string __local__main_s7="";
string __local__main_s8="";
string __local__main_s9="";
int __local_errPointer=0;
string EnhancedReturnString;
try{
bool __local_resume=false;
if (err__main_app_start>0) {
// The restore order must mirror the array built in the catch: index 0 holds s9, index 1 s2, and so
// on up to index 9 holding s5.
__local__main_s5=localVars[9];
__local__main_s1=localVars[8];
__local__main_s8=localVars[7];
__local__main_s4=localVars[6];
__local__main_s0=localVars[5];
__local__main_s7=localVars[4];
__local__main_s3=localVars[3];
__local__main_s6=localVars[2];
__local__main_s2=localVars[1];
__local__main_s9=localVars[0];
if (err__main_app_start==1) {
err__main_app_start=0;
__local_resume=true;
}}
if (!__local_resume) {
htControls.Remove("__main_reg");
__main_reg= new Registry.Registry();
htControls.Add("__main_reg",__main_reg);
if(!CEnhancedObject.htShemotAzamim.Contains(__main_reg)){CEnhancedObject.htShemotAzamim.Add(__main_reg,"__main_reg");}
__main_reg.RootKey((uint)(double.Parse("2147483649", cul)));
htControls.Remove("__main_input");
__main_input= new ControlsExDevice.InputBox();
htControls.Add("__main_input",__main_input);
if(!CEnhancedObject.htShemotAzamim.Contains(__main_input)){CEnhancedObject.htShemotAzamim.Add(__main_input,"__main_input");}
// Registration runs before the wait cursor appears.
__main_registration();
System.Windows.Forms.Cursor.Current=System.Windows.Forms.Cursors.WaitCursor;
htControls.Remove("__main_hard");
__main_hard= new System.Hardware();
htControls.Add("__main_hard",__main_hard);
if(!CEnhancedObject.htShemotAzamim.Contains(__main_hard)){CEnhancedObject.htShemotAzamim.Add(__main_hard,"__main_hard");}
__main_hard.GCCollect();
htControls.Remove("__main_coltype");
__main_coltype= new talleVex.talleVex.ColumnType();
htControls.Add("__main_coltype",__main_coltype);
if(!CEnhancedObject.htShemotAzamim.Contains(__main_coltype)){CEnhancedObject.htShemotAzamim.Add(__main_coltype,"__main_coltype");}
htControls.Remove("__main_lv1");
__main_lv1= new talleVex.talleVex.Listview(CEnhancedObject.GetControlStringOrRef("main", "frmExoList"), -4, 20, 245, 250);
htControls.Add("__main_lv1",__main_lv1);
if(!CEnhancedObject.htShemotAzamim.Contains(__main_lv1)){CEnhancedObject.htShemotAzamim.Add(__main_lv1,"__main_lv1");}
__main_lv1.FullRowSelect=true;
__main_lv1.SetRowColor(System.Drawing.Color.FromArgb(-16777216), System.Drawing.Color.FromArgb(80, 80, 80));
__main_lv1.FontColor=System.Drawing.Color.FromArgb(-1);
__main_setlistcolumns();
htControls.Remove("__main_lv2");
__main_lv2= new talleVex.talleVex.Listview(CEnhancedObject.GetControlStringOrRef("main", "frmDetails"), -4, 20, 245, 250);
htControls.Add("__main_lv2",__main_lv2);
if(!CEnhancedObject.htShemotAzamim.Contains(__main_lv2)){CEnhancedObject.htShemotAzamim.Add(__main_lv2,"__main_lv2");}
__main_lv2.FullRowSelect=true;
__main_lv2.SetRowColor(System.Drawing.Color.FromArgb(-16777216), System.Drawing.Color.FromArgb(80, 80, 80));
__main_lv2.FontColor=System.Drawing.Color.FromArgb(-1);
__main_lv2.AddColumn("Parameter", 120, 0, false, __main_coltype.NText);
__main_lv2.AddColumn("Value", 120, 0, false, __main_coltype.NText);
((string[])var__main_objfile)[0]="/exodata/keigai.csv";
((string[])var__main_objfile)[1]="/exodata/transit.csv";
__main_loadexodatabase();
// Defaults to index 0 in both selectors so they have a value when no ini file exists.
__main_cmbgmew.SelectedIndex=0;
__main_cmbgmns.SelectedIndex=0;
__main_frmexo.show();
if (System.IO.File.Exists(System.IO.Path.Combine(b4pdir, "keigai.ini"))) {
// Only a failure while reading the ini resumes; a short file (fewer than 10 fields) or a bad value
// resumes at __main_computelocation, keeping any fields already applied.
__local_errPointer=1;
htStreams.Add("_main_c1",new CStreamReader(System.IO.Path.Combine(b4pdir, "keigai.ini"), System.Text.Encoding.UTF8));
// Field order: E/W index, longitude degrees, minutes, seconds, N/S index, latitude degrees,
// minutes, seconds, time-zone text, sv. For example "1,10,20,30,0,45,0,0,2,1" selects index 1 for
// E/W, 10°20'30" longitude, 45° latitude, time zone "2" and sv 1.
var__main_loc=((System.IO.StreamReader)htStreams["_main_c1"]).ReadToEnd().Split(",".ToCharArray());
if (htStreams.Contains("_main_c1")) {
((IStream)htStreams["_main_c1"]).Close();htStreams.Remove("_main_c1");
System.GC.Collect();
}
__local__main_s0=((string[])var__main_loc)[0];
__main_cmbgmew.SelectedIndex=(int)(__local__main_s0==null ? 0d : ToNumber(__local__main_s0));
__local__main_s1=((string[])var__main_loc)[1];
__main_numlondeg.Value=(int)(__local__main_s1==null ? 0d : ToNumber(__local__main_s1));
__local__main_s2=((string[])var__main_loc)[2];
__main_numlonmin.Value=(int)(__local__main_s2==null ? 0d : ToNumber(__local__main_s2));
__local__main_s3=((string[])var__main_loc)[3];
__main_numlonsec.Value=(int)(__local__main_s3==null ? 0d : ToNumber(__local__main_s3));
__local__main_s4=((string[])var__main_loc)[4];
__main_cmbgmns.SelectedIndex=(int)(__local__main_s4==null ? 0d : ToNumber(__local__main_s4));
__local__main_s5=((string[])var__main_loc)[5];
__main_numlatdeg.Value=(int)(__local__main_s5==null ? 0d : ToNumber(__local__main_s5));
__local__main_s6=((string[])var__main_loc)[6];
__main_numlatmin.Value=(int)(__local__main_s6==null ? 0d : ToNumber(__local__main_s6));
__local__main_s7=((string[])var__main_loc)[7];
__main_numlatsec.Value=(int)(__local__main_s7==null ? 0d : ToNumber(__local__main_s7));
__local__main_s8=((string[])var__main_loc)[8];
__main_txtzt.Text=__local__main_s8==null ? "" : __local__main_s8;
__local__main_s9=((string[])var__main_loc)[9];
__main_numsv.Value=(int)(__local__main_s9==null ? 0d : ToNumber(__local__main_s9));
}
else {
// With no ini the time zone comes from __main_gettimezone, and the location form is opened further
// down.
__main_txtzt.Text=__main_gettimezone();
}
}
// Reached on both the normal path and the resume path, so the location fields are always
// recomputed from the controls.
__main_computelocation();
// When cPPC is "true", a notify icon routes its clicks to the shared handler. Otherwise the
// backlight and minimize menus are disabled and the form is wrapped in FormLib.
if (cPPC=="true") {
htControls.Remove("__main_ni");
__main_ni= new NotifyIconNS.NotifyIcon();
htControls.Add("__main_ni",__main_ni);
if(!CEnhancedObject.htShemotAzamim.Contains(__main_ni)){CEnhancedObject.htShemotAzamim.Add(__main_ni,"__main_ni");}
__main_ni.Click += new System.EventHandler(CEnhancedObject.MetapelEruim);
__main_ni.Add();
}
else {
__main_mnubacklight.Enabled=false;
__main_mnuminimize.Enabled=false;
htControls.Remove("__main_flb");
__main_flb= new FormLib.FormLib((System.Windows.Forms.Form)CEnhancedObject.GetControlStringOrRef("main", "frmExo"), this);
htControls.Add("__main_flb",__main_flb);
if(!CEnhancedObject.htShemotAzamim.Contains(__main_flb)){CEnhancedObject.htShemotAzamim.Add(__main_flb,"__main_flb");}
__main_changefont();
}
__main_cmbtransit.SelectedIndex=0;
var__main_e="0";
__main_getdata();
// Built after __main_getdata, so the menu text uses the current var__main_p_n.
__main_mnusavegskyplacemark.Text="Save [" + var__main_p_n + "] for GSky";
__main_drawimage();
var__main_sunadded="false";
System.Windows.Forms.Cursor.Current=System.Windows.Forms.Cursors.Default;
if (!System.IO.File.Exists(System.IO.Path.Combine(b4pdir, "keigai.ini"))) {
__main_frmlocation.show();
}
EnhancedReturnString = "";
}
catch (System.Exception e){
// Only a failure after errPointer was set resumes; an earlier one is reported by ShowError and
// setup stops.
if (__local_errPointer>0){
lastError=e;
err__main_app_start=__local_errPointer;
localVars=new string[]{__local__main_s9,__local__main_s2,__local__main_s6,__local__main_s3,__local__main_s7,__local__main_s0,__local__main_s4,__local__main_s8,__local__main_s1,__local__main_s5};
EnhancedReturnString=__main_app_start();
}
else {
ShowError(e, "__main_app_start");
EnhancedReturnString = "";
}
}
return EnhancedReturnString;
}
string __main_butttransitdata_click(){
try{
// Does the same as the exo data button: fills the planet data and shows the details form.
__main_showplanetdata();
__main_frmdetails.show();
return "";
}
catch (System.Exception e){
ShowError(e, "__main_butttransitdata_click");
return "";
}
}
string __main_buttgradii_click(){
try{
// __main_plotmass receives all its arguments as strings, including the colour value.
__main_plotmass("Rsun", " Star Radii Distribution","xS","1.1", "-8126332");
return "";
}
catch (System.Exception e){
ShowError(e, "__main_buttgradii_click");
return "";
}
}
string __main_orbitgravity(){
string __local__main_msun="";
string __local__main_a1="";
string __local__main_p1="";
try{
// The min value uses the farthest distance a(1+e) and the max value the closest distance a(1−e).
// With e = 1 the max divides by zero and becomes Infinity without throwing.
var__main_rad_sol_min=(31.988 * ToNumber(var__main_s_r) / (ToNumber(var__main_p_a) * (1d + ToNumber(var__main_p_e)))).ToString(cul);
var__main_rad_sol_max=(31.988 * ToNumber(var__main_s_r) / (ToNumber(var__main_p_a) * (1d - ToNumber(var__main_p_e)))).ToString(cul);
// The semi-major axis scaled by var__main_au and 100000 before the gravity formula.
__local__main_a1=(ToNumber(var__main_p_a) * ToNumber(var__main_au) * 100000d).ToString(cul);
__local__main_p1=(ToNumber(var__main_m_jup) * ToNumber(var__main_p_m)).ToString(cul);
__local__main_msun=(ToNumber(var__main_m_sun) * ToNumber(var__main_s_m)).ToString(cul);
// The bracket 2/a1 − 1/a1 equals 1/a1, so this is the orbital speed at distance a, scaled back
// down by 100000.
var__main_p_vm=(System.Math.Sqrt(ToNumber(var__main_gg) * (ToNumber(__local__main_msun) + ToNumber(__local__main_p1)) * (2d / ToNumber(__local__main_a1) - 1d / ToNumber(__local__main_a1))) / 100000d).ToString(cul);
// Speed at the farthest point is vm·√((1−e)/(1+e)) and at the closest point vm·√((1+e)/(1−e)); for
// e = 0.6 these are 0.5·vm and 2·vm.
var__main_p_va=(ToNumber(var__main_p_vm) * System.Math.Sqrt((1d - ToNumber(var__main_p_e)) / (1d + ToNumber(var__main_p_e)))).ToString(cul);
var__main_p_vp=(ToNumber(var__main_p_vm) * System.Math.Sqrt((1d + ToNumber(var__main_p_e)) / (1d - ToNumber(var__main_p_e)))).ToString(cul);
// The circumference of a circle of radius a·var__main_au.
var__main_p_vl=(2d * ToNumber(var__main_pi) * ToNumber(var__main_p_a) * ToNumber(var__main_au)).ToString(cul);
}
catch (System.Exception e){
ShowError(e, "__main_orbitgravity");
}
return "";}
string __main_buttgmass_click(){
try{
__main_plotmass("M [jup]", " Mass Distribution","Mj","1.5", "-65536");
return "";
}
catch (System.Exception e){
ShowError(e, "__main_buttgmass_click");
return "";
}
}
string __main_buttexodata_click(){
try{
__main_showplanetdata();
__main_frmdetails.show();
return "";
}
catch (System.Exception e){
ShowError(e, "__main_buttexodata_click");
return "";
}
}
string __main_computelocation(){
try{
// Degrees, minutes and seconds are combined and divided by var__main_rad; for example 10°30'0"
// becomes 10.5 before the division. Selector index 1 negates the value.
var__main_gl=(((double)__main_numlondeg.Value + (double)__main_numlonmin.Value / 60d + (double)__main_numlonsec.Value / 3600d) / ToNumber(var__main_rad)).ToString(cul);
if (__main_cmbgmew.SelectedIndex==1) {
var__main_gl=(0d - ToNumber(var__main_gl)).ToString(cul);
}
var__main_gb=(((double)__main_numlatdeg.Value + (double)__main_numlatmin.Value / 60d + (double)__main_numlatsec.Value / 3600d) / ToNumber(var__main_rad)).ToString(cul);
if (__main_cmbgmns.SelectedIndex==1) {
var__main_gb=(0d - ToNumber(var__main_gb)).ToString(cul);
}
var__main_zt=__main_txtzt.Text;
var__main_sv=__main_numsv.Value.ToString(cul);
// Time zone plus sv, as a fraction of a day; for zone "9" and sv 1, (9 + 1) / 24 ≈ 0.4167.
var__main_deltat=((ToNumber(var__main_zt) + ToNumber(var__main_sv)) / 24d).ToString(cul);
return "";
}
catch (System.Exception e){
ShowError(e, "__main_computelocation");
return "";
}
}
}
}
