/*
 * Probes which OpenGL features and limits the current machine supports, stores the results in
 * fields behind read-only or settable properties, and can also keep a line-by-line text report.
 * AquireProperties(IntPtr) builds a temporary double-buffered RGBA context on a window's device
 * context, runs the parameterless AquireProperties, then detaches and deletes the context and
 * releases the device context. The parameterless overload assumes a context is already current on
 * the calling thread. It runs the probes in a fixed order because later probes read flags set by
 * earlier ones: the GLSL probe reads the VBO and FBO flags, and the shadow mapping probe reads the
 * GLSL, depth texture, VBO and FBO flags. Each probe resets its own fields first and catches
 * exceptions, so a failure leaves zero, false or -1.
 */
using System;
using System.Collections.Specialized;
using System.Text;

using Tao.OpenGl;
using Tao.Platform.Windows;

namespace Brivelin.MeltaBex.Renderer
{
		/// <summary>
		/// Tools and routines to gather information about OpenGL features
		/// supported by the current hardware.
		/// </summary>
		public class OpenGLProperties
		{
				/// <summary>
				/// Builds object and eventually make OpenGL context report messages.
				/// </summary>
				/// <param name="doReport">Should OpenGL send message while it extract the
				/// properties?</param>
				public OpenGLProperties( bool doReport )
				{
						// Only decides whether report lines are collected; the ReportEnabled
						// property can change it later, and the probes run the same way either
						// way.
						reportEnabled = doReport;
				}
				// ---------------------------------------------------------------
				// Only public methods
				// ---------------------------------------------------------------
				/// <summary>
				/// Requires the context through the window handle.
				/// </summary>
				public void AquireProperties( IntPtr windowHandle )
				{
						// Clears the previous report so the failure messages below start a fresh
						// one; on success the parameterless overload clears again, so only the
						// probe lines remain.
						ClearReport();

						// With a zero handle no probe runs, so every capability field keeps its
						// earlier value, which on a new object is the default from the field
						// initializers.
						if( windowHandle == System.IntPtr.Zero )
						{
								Log( "Trying to load OpenGL properties from a non valid windows handle." );
								return;
						}

						// The device context from GetDC must be released with ReleaseDC on every
						// exit path below; each early return does this before it logs.
						IntPtr theDC = User.GetDC( windowHandle );
						bool swapResult = Gdi.SwapBuffers( theDC );

						// We need to create a context

						Gdi.PIXELFORMATDESCRIPTOR pfd = new Gdi.PIXELFORMATDESCRIPTOR();

						// The request is 32-bit color, 32-bit depth and 8-bit stencil, double
						// buffered, drawing to a window with OpenGL; the zeroed per-channel fields
						// leave the channel layout to the driver.
						pfd.nVersion      = 1;
						pfd.dwFlags       = Gdi.PFD_DRAW_TO_WINDOW | Gdi.PFD_SUPPORT_OPENGL | Gdi.PFD_DOUBLEBUFFER;
						pfd.iPixelType    = Gdi.PFD_TYPE_RGBA;
						pfd.cColorBits    = 32;
						pfd.cRedBits      = 0;
						pfd.cRedShift     = 0;
						pfd.cGreenBits    = 0;
						pfd.cGreenShift   = 0;
						pfd.cBlueBits     = 0;
						pfd.cBlueShift    = 0;
						pfd.cAlphaBits    = 0;
						pfd.cAlphaShift   = 0;
						pfd.cAccumBits    = 0;
						pfd.cAccumRedBits = 0;
						pfd.cAccumGreenBits = 0;
						pfd.cAccumBlueBits = 0;
						pfd.cAccumAlphaBits = 0;
						// ChoosePixelFormat returns the closest match, so the granted depth and
						// stencil sizes can differ from this request; the stencil probe later
						// reads the real GL_STENCIL_BITS from the created context.
						pfd.cDepthBits    = 32;
						pfd.cStencilBits  = 8;
						pfd.cAuxBuffers   = 0;
						pfd.iLayerType    = Gdi.PFD_MAIN_PLANE;
						pfd.bReserved     = 0;
						pfd.dwLayerMask   = 0;
						pfd.dwVisibleMask = 0;
						pfd.dwDamageMask  = 0;

						int pixelFormat = 0;

						// Search dor valid pixel format

						pixelFormat = Gdi.ChoosePixelFormat( theDC, ref pfd );
						// ChoosePixelFormat returns a positive format index on success and 0 when
						// nothing matches.
						if( pixelFormat == 0 )
						{
								bool releaseResult = User.ReleaseDC( windowHandle, theDC );
								Log( "Could not find valid pixel format. Result may not be correct." );
								return;
						}

						// Set pixel format

						if( !Gdi.SetPixelFormat( theDC, pixelFormat, ref pfd ) )
						{
								// Windows lets a window's pixel format be set only once, so this
								// fails when the window already has a different format; on success
								// the window keeps this format after the method returns.
								bool releaseResult = User.ReleaseDC( windowHandle, theDC );
								Log( "Could not set the pixel format. Results may not be correct." );
								return;
						}

						// wglCreateContext makes a rendering context that matches the pixel format
						// just set; zero means it failed, and only the device context needs
						// releasing then.
						IntPtr glRC = Wgl.wglCreateContext( theDC );
						if( glRC == IntPtr.Zero )
						{
								User.ReleaseDC( windowHandle, theDC );
								Log( "Could not create an OpenGL context. Results may not be correct." );
								return;
						}

						// A context must be current on this thread before any Gl call works; if
						// binding fails, the new context is deleted before the device context is
						// released.
						if( !Wgl.wglMakeCurrent( theDC, glRC ) )
						{
								bool deleteResult = Wgl.wglDeleteContext( glRC );
								bool releaseResult = User.ReleaseDC( windowHandle, theDC );
								Log( "Could not make the OpenGL context current. Results may not be correct." );
								return;
						}

						// We have our context, we can load the properties

						AquireProperties();

						// Free that stuff

						bool makeCurrentResult = Wgl.wglMakeCurrent( IntPtr.Zero, IntPtr.Zero );
						// The context is unbound from the thread just above before it is deleted,
						// and the device context is released last, the reverse of the setup order.
						Wgl.wglDeleteContext( glRC );
						bool eeleaseResult = User.ReleaseDC( windowHandle, theDC );
				}

				/// <summary>
				/// Assumes you have a valid OpenGL context for the current thread and provide
				/// the computer's OpenGL properties.
				/// </summary>
				public void AquireProperties()
				{
						// Start over, in case it's not our first load

						ClearReport();

						// Fills the version, vendor, renderer and extension fields, then each
						// later probe adds its own section to the report.
						GetInfo_InteresingGLStrings();
						GetData_MaxMatrices();
						GetData_Limit_MaxLights1();
						GetData_Limit_MaxTexSize();
						GetData_Limit_MaxStencilValue();
						// This probe sets canDoVertexBufferObjects, which both the GLSL and shadow
						// mapping probes read, so it must run before them.
						GetFeature_ShadersARB();
						// Sets canDoFrameBufferObjects and the FBO formats; the GLSL and shadow
						// mapping probes read the flag, so it must run before them.
						GetFeature_FramebufferEXT();
						GetFeature_ShadersGLSL();
						// Runs last because it requires canDoGLSL, canDoDepthTextures,
						// canDoVertexBufferObjects and canDoFrameBufferObjects to be final
						// already.
						GetFeature_ShadowMappingARB();
				}

				// ---------------------------------------------------------------
				// OpenGL strings
				// ---------------------------------------------------------------

				private void GetInfo_InteresingGLStrings()
				{
						// Reset first, so a missing string leaves an empty value and a missing
						// extension list leaves null rather than the result of an earlier run.
						openGLVersion = "";
						openGLVendor = "";
						openGLRenderer = "";
						openGLExtensions = null;
						LogSection( "OpenGL identification strings" );
						// A null or empty result is treated as unavailable: the field stays empty
						// and only the report notes it.
						string theString = Gl.glGetString( Gl.GL_VERSION );
						if( !string.IsNullOrEmpty( theString ) )
						{
								openGLVersion = theString;
								Log( "   GL_VERSION: " + openGLVersion );
						}
						else
						{
								Log( "   GL_VERSION is not available" );
						}
						theString = Gl.glGetString( Gl.GL_VENDOR );
						if( !string.IsNullOrEmpty( theString ) )
						{
								openGLVendor = theString;
								Log( "   GL_VENDOR: " + openGLVendor );
						}
						else
						{
								Log( "   GL_VENDOR is not available" );
						}
						theString = Gl.glGetString( Gl.GL_RENDERER );
						if( !string.IsNullOrEmpty( theString ) )
						{
								openGLRenderer = theString;
								Log( "   GL_RENDERER: " + openGLRenderer );
						}
						else
						{
								Log( "   GL_RENDERER is not available" );
						}
						theString = Gl.glGetString( Gl.GL_EXTENSIONS );
						if( !string.IsNullOrEmpty( theString ) )
						{
								// Splitting on spaces and dropping empty entries turns "GL_A  GL_B
								// " into two entries, GL_A and GL_B.
								openGLExtensions = theString.Split( new char[] { ' ' }, StringSplitOptions.RemoveEmptyEntries );
								Log( "   GL_EXTENSIONS:" );
								// A string made only of spaces passes the empty check but splits
								// into zero entries, so the field becomes an empty array, not
								// null.
								if( openGLExtensions.Length == 0 )
								{
										Log( "      (none)" );
										return;
								}
								for( int i = 0; i < openGLExtensions.Length; ++i )
								{
										Log( "      " + openGLExtensions[i] );
								}
								return;
						}
						// Reached only when the extension string was null or empty;
						// openGLExtensions then stays null.
						Log( "   GL_EXTENSIONS is not available" );
				}

				/// <summary>
				/// Just a compatibility descriptor string.
				/// </summary>
				public string OpenGLVersion
				{
						get { return openGLVersion; }
				}

				/// <summary>
				/// Who made this renderer
				/// </summary>
				public string OpenGLVendor
				{
						get { return openGLVendor; }
				}

				/// <summary>
				/// The name of the rendering hardware.
				/// </summary>
				public string OpenGLRenderer
				{
						get { return openGLRenderer; }
				}

				/// <summary>
				/// Some OpenGL extra features.
				/// Extentions exemples:
				/// GL_ARB_multitexture
				///  GL_EXT_blend_func_separate
				///  GL_EXT_point_parameters
				///  GL_EXT_text_fragment_shader
				///  GL_EXT_texture_mirror_clamp
				///  GL_NV_blend_square
				///  GL_NV_light_max_exponent
				///  GL_NV_texgen_reflection
				///  GL_S3_s3tc
				/// Use Tao.OpenGL.Gl.IsExtensionSupported( "name" ) to check if
				/// an extention name is supported.
				/// </summary>
				public string[] OpenGLExtensions
				{
						// Returns the stored array itself, so it is null when GL_EXTENSIONS was
						// unavailable, and a caller that changes its elements changes what this
						// object holds.
						get { return openGLExtensions; }
				}

				// ---------------------------------------------------------------
				// Model/View matrix stacks
				// ---------------------------------------------------------------

				private void GetData_MaxMatrices()
				{
						// The stack depths go only to the report; no field keeps them, so with
						// reporting disabled this probe has no lasting effect.
						LogSection( "Checking for maximum count of matrices in the 2 matrix stacks:" );
						try
						{
								// One element is enough for each query; every glGetIntegerv call
								// overwrites theResult[0] before it is logged.
								int[] theResult = new int[1];

								Gl.glGetIntegerv( Gl.GL_MAX_MODELVIEW_STACK_DEPTH, theResult );
								Log( "   GL_MAX_MODELVIEW_STACK_DEPTH: " + theResult[0].ToString() );
								Gl.glGetIntegerv( Gl.GL_MAX_PROJECTION_STACK_DEPTH, theResult );
								Log( "   GL_MAX_PROJECTION_STACK_DEPTH: " + theResult[0].ToString() );
								Gl.glGetIntegerv( Gl.GL_MAX_TEXTURE_STACK_DEPTH, theResult );
								Log( "   GL_MAX_TEXTURE_STACK_DEPTH: " + theResult[0].ToString() );
						}
						catch( Exception ex )
						{
								Log( "Exception occured: " + ex.Message );
						}
				}

				// ---------------------------------------------------------------
				// Max lights
				// ---------------------------------------------------------------

				private void GetData_Limit_MaxLights1()
				{
						// Reset before the query so that a thrown exception, or no run at all,
						// leaves 0.
						maxLights = 0;
						LogSection( "Checking  maximum number of light that can be used at the same time:" );
						try
						{
								int[] theResult = new int[1];

								Gl.glGetIntegerv( Gl.GL_MAX_LIGHTS, theResult );
								maxLights = theResult[0];
								Log( "   GL_MAX_LIGHTS: " + maxLights.ToString() );
						}
						catch( Exception ex )
						{
								Log( "Exception occured: " + ex.Message );
								maxLights = 0;
						}
				}

				/// <summary>
				/// Max number of OpenGL lights
				/// When this value is not available, or is unusable for some reason,
				/// 0. If 0, it is recommended that the user look for other ways to
				/// lighten its application (does nothing really).
				/// </summary>
				public int MaxLights
				{
						get { return maxLights; }
				}

				// ---------------------------------------------------------------
				// Max tex size
				// ---------------------------------------------------------------

				private void GetData_Limit_MaxTexSize()
				{
						// All three results are reset together, and the catch resets them again,
						// so a throw partway through never leaves a mix of old and new values.
						maxTexSize = 0;
						canDoNonPow2Textures = false;
						canDoDepthTextures = false;
						LogSection( "Checking  maximum dimension of an OpenGL texture:" );
						try
						{
								int[] theResult = new int[1];

								Gl.glGetIntegerv( Gl.GL_MAX_TEXTURE_SIZE, theResult );
								maxTexSize = theResult[0];
								Log( "   GL_MAX_TEXTURE_SIZE: " + maxTexSize.ToString() );
								// Either spelling of the extension name counts as support.
								canDoNonPow2Textures = Gl.IsExtensionSupported( "ARB_texture_non_power_of_two" ) ||
										 Gl.IsExtensionSupported( "GL_ARB_texture_non_power_of_two" );
								Log( "   Support for non power of 2 textures: " + (canDoNonPow2Textures ? "enabled" : "disabled") );
								// canDoDepthTextures is one of the prerequisites the shadow
								// mapping probe checks later.
								canDoDepthTextures = Gl.IsExtensionSupported( "GL_ARB_depth_texture" );
								Log( "   Support for depth textures: " + (canDoDepthTextures ? "enabled" : "disabled") );
						}
						catch( Exception ex )
						{
								Log( "Exception occured: " + ex.Message );
								maxTexSize = 0;
								canDoNonPow2Textures = false;
								canDoDepthTextures = false;
						}
				}

				/// <summary>
				/// Max size OpenGL textures can be, in each of their dimensions.
				/// 0 when unknown or unusable.
				/// Must always be at least 64 on any decent display adapter.
				/// </summary>
				public int MaxTexSize
				{
						get { return maxTexSize; }
				}

				/// <summary>
				/// Support for textures that are not power of 2 in x or y
				/// ARB_texture_non_power_of_two
				/// Greatly improves speed of operations for textures that are
				/// not power of 2 (i.e. mostly anything). Helpfull.
				/// </summary>
				public bool CanDoNonPow2Textures
				{
						get { return canDoNonPow2Textures; }
				}

				/// <summary>
				/// Support for textures that are rendering depth buffer information.
				/// If that feature is supported, the hardware is able to take over
				/// simple shadow rendering (for exemple).
				/// GL_ARB_depth_texture
				/// </summary>
				public bool CanDoDepthTextures
				{
						get { return canDoDepthTextures; }
				}

				// ---------------------------------------------------------------
				// stencil buffer
				// ---------------------------------------------------------------

				private void GetData_Limit_MaxStencilValue()
				{
						// Reset so that an exception or a missing stencil buffer both end with 0
						// bits and no wrap support.
						stencilBits = 0;
						stencilWraps = false;
						LogSection( "Checking value range of stencil buffer:" );
						try
						{
								int[] theValue = new int[1];
								// GL_STENCIL_BITS describes the current framebuffer, so through
								// the handle overload it reports what the chosen pixel format
								// granted, e.g. 8 when the requested 8 bits were given; 0 means no
								// stencil buffer.
								Gl.glGetIntegerv( Gl.GL_STENCIL_BITS, theValue );
								stencilBits = theValue[0];
								// stencilWraps is set from the extension list even when
								// stencilBits is 0; only the report skips it in that case.
								stencilWraps = Gl.IsExtensionSupported( "EXT_stencil_wrap" );

								if( stencilBits != 0 )
								{
										Log( "    stencil buffer info:" );
										Log( "       GL_STENCIL_BITS: " + stencilBits.ToString() );
										Log( "       stencil wraps: " + (stencilWraps ? "enabled" : "disabled") );
								}
								else
								{
										Log( "stencil buffer are not used..." );
								}
						}
						catch( Exception ex )
						{
								Log( "Exception occured: " + ex.Message );
								stencilBits = 0;
								stencilWraps = false;
						}
				}

				/// <summary>
				/// How many bits are available for the stencil buffer value range.
				/// </summary>
				public int StencilBits
				{
						get { return stencilBits; }
				}

				/// <summary>
				/// Support of that relatively new feature of stencil buffer.
				/// </summary>
				public bool StencilWraps
				{
						get { return stencilWraps; }
				}

				// ---------------------------------------------------------------
				// Vertex Buffer Objects
				// ---------------------------------------------------------------

				private void GetFeature_ShadersARB()
				{
						// Starts false so an exception or a missing extension both leave VBO
						// support off.
						canDoVertexBufferObjects = false;
						LogSection( "Checking for support of Vertex Buffer Objects (VBO):" );
						try
						{
								canDoVertexBufferObjects = Gl.IsExtensionSupported( "GL_ARB_vertex_buffer_object" );
								Log( "   extention found: " + ( canDoVertexBufferObjects ? "enabled" : "disabled" ) );
								if( canDoVertexBufferObjects )
								{
										// Once one entry point fails, CheckEntryPoint skips the
										// rest; for example, a missing glBindBufferARB leaves
										// glBufferDataARB and glDeleteBuffersARB unchecked and the
										// flag false.
										CheckEntryPoint( "glGenBuffersARB", ref canDoVertexBufferObjects );
										CheckEntryPoint( "glBindBufferARB", ref canDoVertexBufferObjects );
										CheckEntryPoint( "glBufferDataARB", ref canDoVertexBufferObjects );
										CheckEntryPoint( "glDeleteBuffersARB", ref canDoVertexBufferObjects );
										if( canDoVertexBufferObjects )
										{
												Log( "   ==> support is valid" );
										}
										else
										{
												Log( "   ==> support is not valid, bad driver?" );
										}
								}
								if( canDoVertexBufferObjects )
								{
										Log( "   ==> information may not be correct, some functions could be unmatched with the extension." );
								}
						}
						catch( Exception ex )
						{
								Log( "Exception occured: " + ex.Message );
								canDoVertexBufferObjects = false;
						}
				}

				/// <summary>
				/// Support for VBO.
				/// </summary>
				public bool CanDoVertexBufferObjects
				{
						get { return canDoVertexBufferObjects; }
						// The setter overrides the detected value, but the GLSL and shadow mapping
						// probes read the field only during AquireProperties, so setting it
						// afterwards does not change CanDoGLSL or CanDoShadowMapping.
						set { canDoVertexBufferObjects = value; }
				}

				// ---------------------------------------------------------------
				// Frame Buffer Objects
				// ---------------------------------------------------------------

				private void GetFeature_FramebufferEXT()
				{
						// -1 in both modes means no working color and depth pair has been found;
						// they are set together only when a complete framebuffer is confirmed.
						canDoFrameBufferObjects = false;
						fboColorMode = -1;
						fboDepthMode = -1;
						LogSection( "Checking for support of Frame Buffer Objects (FBO):" );
						try
						{
								canDoFrameBufferObjects = Gl.IsExtensionSupported( "GL_EXT_framebuffer_object" );
								Log( "   extention found: " + (canDoFrameBufferObjects ? "enabled" : "disabled") );
								if( canDoFrameBufferObjects )
								{
										CheckEntryPoint( "glIsRenderbufferEXT", ref canDoFrameBufferObjects );
										CheckEntryPoint( "glBindRenderbufferEXT", ref canDoFrameBufferObjects );
										CheckEntryPoint( "glDeleteRenderbuffersEXT", ref canDoFrameBufferObjects );
										CheckEntryPoint( "glGenRenderbuffersEXT", ref canDoFrameBufferObjects );
										CheckEntryPoint( "glIsFramebufferEXT", ref canDoFrameBufferObjects );
										CheckEntryPoint( "glBindFramebufferEXT", ref canDoFrameBufferObjects );
										CheckEntryPoint( "glDeleteFramebuffersEXT", ref canDoFrameBufferObjects );
										CheckEntryPoint( "glFramebufferTexture2DEXT", ref canDoFrameBufferObjects );
										CheckEntryPoint( "glBindRenderbufferEXT", ref canDoFrameBufferObjects );
										CheckEntryPoint( "glFramebufferRenderbufferEXT", ref canDoFrameBufferObjects );
										CheckEntryPoint( "glCheckFramebufferStatusEXT", ref canDoFrameBufferObjects );
										if( canDoFrameBufferObjects )
										{
												Log( "   ==> support is valid" );
										}
										else
										{
												Log( "   ==> support is not valid, bad driver?" );
										}
								}
								if( canDoFrameBufferObjects )
								{
										// Beyond the extension and entry points, support is
										// confirmed by building a real 256 by 256 framebuffer and
										// checking that at least one format pair makes it
										// complete.
										int aFBOTestSize = 256;
										// The IDs start at -1 so DeleteFBO only deletes names that
										// were actually generated.
										int theFBO_ID = -1, theDepthRBO_ID = -1, theColorRBO_ID = -1;
										int[] theBOName = new int[1];
										// The framebuffer is generated and bound before the inner
										// try, so its finally block can always restore the default
										// binding.
										Gl.glGenFramebuffersEXT( 1, theBOName );
										theFBO_ID = theBOName[0];
										Gl.glBindFramebufferEXT( Gl.GL_FRAMEBUFFER_EXT, theFBO_ID );
										try
										{
												Gl.glGenRenderbuffersEXT( 1, theBOName );
												theColorRBO_ID = theBOName[0];
												Gl.glGenRenderbuffersEXT( 1, theBOName );
												theDepthRBO_ID = theBOName[0];
												// Both arrays list formats from most to least
												// preferred, so the first complete pair found is the
												// best one available.
												int[] theColorMode = new int[] { Gl.GL_RGBA8, Gl.GL_RGBA };
												int[] theDepthMode = new int[] { Gl.GL_DEPTH_COMPONENT32, Gl.GL_DEPTH_COMPONENT24, Gl.GL_DEPTH_COMPONENT16, Gl.GL_DEPTH_COMPONENT };

												// Each color format is tried with every depth
												// format; for example, if RGBA8 with
												// DEPTH_COMPONENT32 is incomplete but RGBA8 with
												// DEPTH_COMPONENT24 is complete, the result is RGBA8
												// and DEPTH_COMPONENT24 and the loops stop.
												for( int i = 0; i < theColorMode.Length; ++i )
												{
														// The color renderbuffer is bound and its storage
														// reallocated at the size under test, then attached
														// as color attachment 0.
														Gl.glBindRenderbufferEXT( Gl.GL_RENDERBUFFER_EXT, theColorRBO_ID );
														Gl.glRenderbufferStorageEXT( Gl.GL_RENDERBUFFER_EXT, theColorMode[i], aFBOTestSize, aFBOTestSize );
														Gl.glFramebufferRenderbufferEXT( Gl.GL_FRAMEBUFFER_EXT, Gl.GL_COLOR_ATTACHMENT0_EXT, Gl.GL_RENDERBUFFER_EXT, theColorRBO_ID );
														// The depth renderbuffer stays bound through the
														// inner loop, so each glRenderbufferStorageEXT call
														// there reallocates it in the next depth format.
														Gl.glBindRenderbufferEXT( Gl.GL_RENDERBUFFER_EXT, theDepthRBO_ID );
														for( int j = 0; j < theDepthMode.Length; ++j )
														{
																Gl.glRenderbufferStorageEXT( Gl.GL_RENDERBUFFER_EXT, theDepthMode[j], aFBOTestSize, aFBOTestSize );
																Gl.glFramebufferRenderbufferEXT( Gl.GL_FRAMEBUFFER_EXT, Gl.GL_DEPTH_ATTACHMENT_EXT, Gl.GL_RENDERBUFFER_EXT, theDepthRBO_ID );
																// Only a framebuffer reported complete counts; both
																// modes are stored together and the inner loop
																// stops.
																if( Gl.glCheckFramebufferStatusEXT( Gl.GL_FRAMEBUFFER_EXT ) == Gl.GL_FRAMEBUFFER_COMPLETE_EXT )
																{
																		fboColorMode = theColorMode[i];
																		fboDepthMode = theDepthMode[j];
																		break;
																}
														}
														// Since both modes are set together, checking both
														// stops the outer loop as soon as any pair has
														// worked.
														if( (fboColorMode >= 0) && (fboDepthMode >= 0) )
														{
																break;
														}
												}
												if( (fboColorMode >= 0) && (fboDepthMode >= 0) )
												{
														// These switches only write to the report; the
														// stored mode values do not depend on them.
														switch( fboColorMode )
														{
																case Gl.GL_RGBA8:
																		Log( "   ==> color and alpha channels available (RGBA8)" );
																		break;
																case Gl.GL_RGBA:
																		Log( "   ==> quality would be better with alpha (probably not needed)" );
																		break;
														}
														switch( fboDepthMode )
														{
																case Gl.GL_DEPTH_COMPONENT32:
																		Log( "   ==> high quality depth values (32F_STENCIL8)" );
																		break;
																case Gl.GL_DEPTH_COMPONENT24:
																		Log( "   ==> high quality depth values (32F_COMPONENT32F)" );
																		break;
																case Gl.GL_DEPTH_COMPONENT16:
																		Log( "   ==> normal depth support (24S_8)" );
																		break;
																case Gl.GL_DEPTH_COMPONENT:
																		Log( "   ==> long steps in depth (32F_COMPONENT32F)" );
																		break;
														}
												}
												else
												{
														// With no complete pair, FBO support is turned off
														// and both modes stay -1.
														Log( "   ==> no available bit depth or unusable..." );
														canDoFrameBufferObjects = false;
												}
										}
										finally
										{
												// Rebinding framebuffer 0 restores the window's own
												// framebuffer even when the probing throws.
												Gl.glBindFramebufferEXT( Gl.GL_FRAMEBUFFER_EXT, 0 );
										}
										// Runs after the default framebuffer is bound again;
										// DeleteFBO also sets each ID back to -1.
										DeleteFBO( ref theColorRBO_ID, ref theDepthRBO_ID, ref theFBO_ID );
								}
								if( canDoFrameBufferObjects )
								{
										Log( "   ==> support is valid" );
								}
						}
						catch( Exception ex )
						{
								Log( "Exception occured: " + ex.Message );
								canDoFrameBufferObjects = false;
						}
				}

				/// <summary>
				/// Deletes each name that is 0 or more and sets its variable to -1, so a second
				/// call with the same variables deletes nothing; it needs a current context with
				/// the FBO entry points loaded.
				/// </summary>
				public static void DeleteFBO( ref int colorRbo, ref int depthRbo, ref int theFbo )
				{
						// One array is reused for the three deletions, each of which passes a
						// count of one name.
						int[] theNames = new int[1];
						if( colorRbo >= 0 )
						{
								theNames[0] = colorRbo;
								Gl.glDeleteRenderbuffersEXT( 1, theNames );
								colorRbo = -1;
						}
						if( depthRbo >= 0 )
						{
								theNames[0] = depthRbo;
								Gl.glDeleteRenderbuffersEXT( 1, theNames );
								depthRbo = -1;
						}
						if( theFbo >= 0 )
						{
								theNames[0] = theFbo;
								Gl.glDeleteFramebuffersEXT( 1, theNames );
								theFbo = -1;
						}
				}

				/// <summary>
				/// Support for off screen rendering.
				/// </summary>
				public bool CanDoFrameBufferObjects
				{
						get { return canDoFrameBufferObjects; }
						// Like the VBO setter, this changes the stored flag only; the GLSL and
						// shadow mapping results already computed from it do not change.
						set { canDoFrameBufferObjects = value; }
				}

				/// <summary>
				/// When FBO present, the best reference (available as driver) for
				/// color format. Can be GL_RGBA8 or GL_RGBA.
				/// Negative ignored (file FBO)
				/// </summary>
				public int FBOColorMode
				{
						get { return fboColorMode; }
				}

				/// <summary>
				/// When FBO present, the best reference (available as driver) for
				/// depth format.
				/// Can be GL_DEPTH_COMPONENT32, GL_DEPTH_COMPONENT24,
				/// GL_DEPTH_COMPONENT16, GL_DEPTH_COMPONENT
				/// Negative ignored (file FBO)
				/// </summary>
				public int FBODepthMode
				{
						get { return fboDepthMode; }
				}

				// ---------------------------------------------------------------
				// GLSL shaders
				// ---------------------------------------------------------------

				private void GetFeature_ShadersGLSL()
				{
						// Reset first so that any exit below, including the early returns after a
						// failed test shader, leaves GLSL support off.
						canDoGLSL = false;
						LogSection( "Checking for support of GL Shading Language (GLSL):" );
						try
						{
								// All four extensions are required; && short-circuits, so once one
								// is missing the rest are not queried.
								canDoGLSL = Gl.IsExtensionSupported( "GL_ARB_shading_language_100" );
								canDoGLSL = canDoGLSL && Gl.IsExtensionSupported( "GL_ARB_shader_objects" );
								canDoGLSL = canDoGLSL && Gl.IsExtensionSupported( "GL_ARB_vertex_shader" );
								canDoGLSL = canDoGLSL && Gl.IsExtensionSupported( "GL_ARB_fragment_shader" );
								Log( "   extention found: " + (canDoGLSL ? "enabled" : "disabled") );
								if( canDoGLSL )
								{
										// Each name is reloaded in turn; after the first failure
										// the remaining checks are skipped and canDoGLSL stays
										// false.
										CheckEntryPoint( "glCreateShader", ref canDoGLSL );
										CheckEntryPoint( "glShaderSource", ref canDoGLSL );
										CheckEntryPoint( "glCompileShader", ref canDoGLSL );
										CheckEntryPoint( "glDeleteShader", ref canDoGLSL );
										CheckEntryPoint( "glCreateProgram", ref canDoGLSL );
										CheckEntryPoint( "glAttachShader", ref canDoGLSL );
										CheckEntryPoint( "glLinkProgram", ref canDoGLSL );
										CheckEntryPoint( "glUseProgram", ref canDoGLSL );
										CheckEntryPoint( "glDeleteProgram", ref canDoGLSL );
										CheckEntryPoint( "glUniform1i", ref canDoGLSL );
										CheckEntryPoint( "glUniform1f", ref canDoGLSL );
										CheckEntryPoint( "glUniform2f", ref canDoGLSL );
										CheckEntryPoint( "glUniform3f", ref canDoGLSL );
										CheckEntryPoint( "glUniform3fv", ref canDoGLSL );
										CheckEntryPoint( "glUniformMatrix2fv", ref canDoGLSL );
										CheckEntryPoint( "glUniformMatrix3fv", ref canDoGLSL );
										CheckEntryPoint( "glUniformMatrix4fv", ref canDoGLSL );
										CheckEntryPoint( "glGetUniformLocation", ref canDoGLSL );
										CheckEntryPoint( "glGetShaderiv", ref canDoGLSL );
										CheckEntryPoint( "glGetProgramiv", ref canDoGLSL );
										CheckEntryPoint( "glGetShaderInfoLog", ref canDoGLSL );
										CheckEntryPoint( "glGetProgramInfoLog", ref canDoGLSL );
										CheckEntryPoint( "glGetActiveUniform", ref canDoGLSL );
										CheckEntryPoint( "glUniformMatrix3fv", ref canDoGLSL );
										if( canDoGLSL )
										{
												Log( "   ==> support is valid" );
										}
										else
										{
												Log( "   ==> support is not valid, bad driver?" );
										}
								}
								if( canDoGLSL )
								{
										// Passing the extension and entry point checks is not
										// enough; a vertex and fragment shader pair must compile
										// and link before support counts.
										string[] theStrings = new string[1];
										int[] theResult = new int[1];

										// Compile vertex shader

										string theVSText = "varying vec3 Normal;\n" +
												"void main(){ Normal = gl_Vertex.xyz; gl_Position = ftransform(); }";
										theStrings[0] = theVSText;
										// The vertex shader passes the vertex position as a
										// varying, which the fragment shader below reads under the
										// same name, so the link step tests that they match.
										int aVertexShader = Gl.glCreateShader( Gl.GL_VERTEX_SHADER );
										Gl.glShaderSource( aVertexShader, 1, theStrings, null );
										// This call returns an exception whent the shader does not compile. However, the
										// info log is better and should be read too.
										try
										{
												Gl.glCompileShader( aVertexShader );
										}
										catch( Exception ex )
										{
												Log( "   exception issued by OpenGL when compiling vertex shader: " + ex.Message );
												Log( "   ==> support is not valid" );
												Gl.glDeleteShader( aVertexShader );
												canDoGLSL = false;
												return;
										}
										// Zeroed first so that a query that writes nothing is read
										// as a failed compile.
										theResult[0] = 0;
										Gl.glGetShaderiv( aVertexShader, Gl.GL_COMPILE_STATUS, theResult );
										if( theResult[0] == 0 )
										{
												Log( "   vertex shader failed to compile:" );
												// The driver's info log explains the failure in the
												// report; ShaderInfoLog gives a placeholder when the
												// log is empty.
												Log( ShaderInfoLog( aVertexShader ) );
												Log( "   ==> support is not valid" );
												canDoGLSL = false;
												Gl.glDeleteShader( aVertexShader );
												return;
										}
										else
										{
												Log( "   vertex shader compiled, computing info log..." );
										}

										// Compile fragment shader

										string theFSText =
												"uniform sampler2D sample;" +
												"varying vec3 Normal;" +
												"void main(){ gl_FragColor = texture2D( sample, Normal.xy ).bgra; }";
										theStrings[0] = theFSText;
										// The fragment shader samples a texture with the varying
										// from the vertex shader, so both stages must compile
										// before the link below.
										int aFragmentShader = Gl.glCreateShader( Gl.GL_FRAGMENT_SHADER );
										Gl.glShaderSource( aFragmentShader, 1, theStrings, null );
										// This call returns an exception whent the shader does not compile. However, the
										// info log is better and should be read too.
										try
										{
												Gl.glCompileShader( aFragmentShader );
										}
										catch( Exception ex )
										{
												Log( "   exception issued by OpenGL when compiling fragment shader: " + ex.Message );
												Log( "   ==> support is not valid" );
												Gl.glDeleteShader( aVertexShader );
												canDoGLSL = false;
												return;
										}
										// Zeroed for the same reason as the vertex shader check:
										// no written status counts as a failure.
										theResult[0] = 0;
										Gl.glGetShaderiv( aFragmentShader, Gl.GL_COMPILE_STATUS, theResult );
										if( theResult[0] == 0 )
										{
												Log( "   fragment shader failed to compile:" );
												Log( ShaderInfoLog( aFragmentShader ) );
												Log( "   ==> support is not valid" );
												canDoGLSL = false;
												Gl.glDeleteShader( aVertexShader );
												Gl.glDeleteShader( aFragmentShader );
												return;
										}
										else
										{
												Log( "   fragment shader compiled, computing info log..." );
										}

										// Link program

										int theProg = Gl.glCreateProgram();
										// Both compiled shaders are attached before linking; the
										// link fails if the stages do not agree on the varying.
										Gl.glAttachShader( theProg, aVertexShader );
										Gl.glAttachShader( theProg, aFragmentShader );
										// This call returns an exception whent the shader does not compile. However, the
										// info log is better and should be read too.
										try
										{
												Gl.glLinkProgram( theProg );
										}
										catch( Exception ex )
										{
												Log( "   exception issued by OpenGL when linking shader program: " + ex.Message );
												Log( "   ==> support is not valid" );
												Gl.glDeleteShader( aVertexShader );
												Gl.glDeleteShader( aFragmentShader );
												Gl.glDeleteProgram( theProg );
												canDoGLSL = false;
												return;
										}
										theResult[0] = 0;
										// GL_LINK_STATUS of 0 means the link failed;
										// ProgramInfoLog then supplies the driver's reason for the
										// report.
										Gl.glGetProgramiv( theProg, Gl.GL_LINK_STATUS, theResult );
										if( theResult[0] == 0 )
										{
												Log( "   shader program failed to link:" );
												Log( ProgramInfoLog( theProg ) );
												Log( "   ==> support is not valid" );
												Gl.glDeleteShader( aVertexShader );
												Gl.glDeleteShader( aFragmentShader );
												Gl.glDeleteProgram( theProg );
												canDoGLSL = false;
												return;
										}

										// Clean up

										Gl.glDeleteShader( aVertexShader );
										// On success the shaders and program are deleted too,
										// since they exist only for this test.
										Gl.glDeleteShader( aFragmentShader );
										Gl.glDeleteProgram( theProg );
										Log( "   shader program test completed successfully" );
								}
								if( canDoGLSL )
								{
										// GLSL support also requires the VBO and FBO flags from
										// the earlier probes; both checks run, so both messages
										// can appear in the report.
										if( !canDoVertexBufferObjects )
										{
												Log( "   ==> support is not valid because CanDoVertexBufferObjects is false" );
												canDoGLSL = false;
										}
										if( !canDoFrameBufferObjects )
										{
												Log( "   ==> support is valid but CanDoFrameBufferObjects is false" );
												canDoGLSL = false;
										}
								}
								if( canDoGLSL )
								{
										Log( "  ==> information is correct, GLSL support is valid" );
								}
						}
						catch( Exception ex )
						{
								// Any exception here, including from the compile tests, turns GLSL
								// support off.
								Log( "Exception occured: " + ex.Message );
								canDoGLSL = false;
						}
				}

				/// <summary>
				/// Support for GLSL.
				/// </summary>
				public bool CanDoGLSL
				{
						get { return canDoGLSL; }
						set { canDoGLSL = value; }
				}

				// ---------------------------------------------------------------
				// Shadow mapping feature
				// ---------------------------------------------------------------

				private void GetFeature_ShadowMappingARB()
				{
						// Reset so that a missing extension, a missing prerequisite or an
						// exception all leave shadow mapping off.
						canDoShadowMapping = false;
						LogSection( "Checking for support of Depth Textures at OpenGL (ARB):" );
						try
						{
								// This checks the same extension that set canDoDepthTextures; the
								// prerequisite checks below decide the final result.
								canDoShadowMapping = Gl.IsExtensionSupported( "GL_ARB_depth_texture" );
								Log( "   extention found: " + (canDoShadowMapping ? "enabled" : "disabled") );
								if( canDoShadowMapping )
								{
										// Each of the four prerequisites is checked on its own, so
										// every missing one adds a line to the report.
										if( !canDoGLSL )
										{
												Log( "   ==> support is not valid because CanDoGLSL is false" );
												canDoShadowMapping = false;
										}
										if( !canDoDepthTextures )
										{
												Log( "   ==> support is not valid because CanDoDepthTextures is false" );
												canDoShadowMapping = false;
										}
										if( !canDoVertexBufferObjects )
										{
												Log( "   ==> support is not valid because CanDoVertexBufferObjects is false" );
												canDoShadowMapping = false;
										}
										if( !canDoFrameBufferObjects )
										{
												Log( "   ==> support is not valid because CanDoFrameBufferObjects is false" );
												canDoShadowMapping = false;
										}
								}
								if( canDoShadowMapping )
								{
										Log( "  ==> information is correct, shadow map support is valid" );
								}
						}
						catch( Exception ex )
						{
								Log( "Exception occured: " + ex.Message );
								canDoShadowMapping = false;
						}
				}

				/// <summary>
				/// Support for shadow map using OpenGL directly
				/// </summary>
				public bool CanDoShadowMapping
				{
						get { return canDoShadowMapping; }
						// The setter stores the value only; nothing else in this class reads this
						// flag.
						set { canDoShadowMapping = value; }
				}

				// ---------------------------------------------------------------
				// Tools and stuff of the like
				// ---------------------------------------------------------------

				private void CheckEntryPoint( string aFunctionName, ref bool aResult )
				{
						// Once aResult is false it stays false, and later calls neither reload nor
						// log anything.
						if( aResult )
						{
								// Gl.ReloadFunction looks up the named function again for the
								// current context; false is logged as a missing entry point.
								aResult = Gl.ReloadFunction( aFunctionName );
								if( !aResult )
								{
										Log( "   returned null entry point: " + aFunctionName );
								}
						}
				}

				/// <summary>
				/// GL_INFO_LOG_LENGTH counts the terminating null, so 1 means an empty log; for a
				/// length of 40 the builder gets capacity 42 and the call may write up to 41
				/// characters.
				/// </summary>
				private string ShaderInfoLog( int aShader )
				{
						int[] theLen = new int[1];
						theLen[0] = 0;
						Gl.glGetShaderiv( aShader, Gl.GL_INFO_LOG_LENGTH, theLen );
						if( theLen[0] > 1 )
						{
								StringBuilder s = new StringBuilder( theLen[0] + 2 );
								Gl.glGetShaderInfoLog( aShader, theLen[0] + 1, null, s );
								return s.ToString();
						}
						else
						{
								// Used when the driver reports no info log, so the report still
								// shows a line.
								return "   [No info log was generated]";
						}
				}

				/// <summary>
				/// Same as ShaderInfoLog but for a program's link log, with the same length rules
				/// and placeholder.
				/// </summary>
				private string ProgramInfoLog( int aProgram )
				{
						int[] theLen = new int[1];
						theLen[0] = 0;
						Gl.glGetProgramiv( aProgram, Gl.GL_INFO_LOG_LENGTH, theLen );
						if( theLen[0] > 1 )
						{
								StringBuilder s = new StringBuilder( theLen[0] + 2 );
								Gl.glGetProgramInfoLog( aProgram, theLen[0] + 1, null, s );
								return s.ToString();
						}
						else
						{
								return "   [No info log was generated]";
						}
				}

				/// <summary>
				/// When reporting is disabled the lines are kept as they are; Report then returns
				/// an empty string anyway.
				/// </summary>
				private void ClearReport()
				{
						if( !reportEnabled ) return;
						reportLines.Clear();
				}

				private void Log( string aLine )
				{
						if( !reportEnabled ) return;
						// Null or empty lines are never stored, and that includes the empty line
						// LogSection passes.
						if( !string.IsNullOrEmpty( aLine ) ) reportLines.Add( aLine );
				}

				/// <summary>
				/// Each section starts with a separator line, then a line with the title after "===
				/// ".
				/// </summary>
				private void LogSection( string aLine )
				{
						if( !reportEnabled ) return;
						Log( "-------------------------------------------------" );
						Log( "=== " + aLine );
						Log( "" );
				}

				/// <summary>
				/// When report is enabled, provides a string that
				/// describes as much matters as possible about the properties
				/// extracted accross AquireProperties.
				/// </summary>
				public string Report
				{
						// Each stored line is added with AppendLine, so every line ends with a
						// newline; with reporting disabled the result is an empty string.
						get
						{
								if( !reportEnabled ) return "";
								StringBuilder report = new StringBuilder();
								for( int i = 0; i < reportLines.Count; ++i )
								{
										report.AppendLine( reportLines[i] );
								}
								return report.ToString();
						}
				}

				/// <summary>
				/// When enabled, OpenGL will provide accurate messages about what it
				/// extracts from the environment.
				/// </summary>
				public bool ReportEnabled
				{
						get { return reportEnabled; }
						// Turning reporting on after AquireProperties does not bring back lines:
						// only lines logged while it is on are kept.
						set { reportEnabled = value; }
				}

				private bool reportEnabled;
				/// <summary>
				/// Created once with the object and only cleared, never replaced, so Report always
				/// reads the same collection.
				/// </summary>
				private StringCollection reportLines = new StringCollection();

				private bool canDoFrameBufferObjects;
				/// <summary>
				/// -1 means no color format has been confirmed; FBOColorMode returns this until a
				/// complete test framebuffer is built.
				/// </summary>
				private int fboColorMode = -1;
				/// <summary>
				/// -1 means no depth format has been confirmed, and it is always set in the same
				/// step as fboColorMode.
				/// </summary>
				private int fboDepthMode = -1;

				private bool canDoVertexBufferObjects;
				private int maxLights;
				private int maxTexSize;
				private bool canDoNonPow2Textures;
				private bool canDoDepthTextures;
				private int stencilBits;
				private bool stencilWraps;
				private bool canDoGLSL;
				private bool canDoShadowMapping;

				/// <summary>
				/// Empty until a probe run finds the string; the GL_VERSION, GL_VENDOR and
				/// GL_RENDERER fields share this rule.
				/// </summary>
				private string openGLVersion = "";
				private string openGLVendor = "";
				private string openGLRenderer = "";
				/// <summary>
				/// Null until GL_EXTENSIONS has been read and found not empty; OpenGLExtensions
				/// returns this array itself.
				/// </summary>
				private string[] openGLExtensions;
		}
}
