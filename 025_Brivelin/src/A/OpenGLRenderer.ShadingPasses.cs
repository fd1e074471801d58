/*
 * Renders the scene's display lists in several OpenGL passes. An opaque base pass draws ambient
 * and emissive colour and lays down depth. Then one additive pass per enabled, visible light with
 * a position or direction redraws every display list with depth writes off and an EQUAL depth
 * test. Each light pass picks one of twelve program choices from three things: the light kind
 * (spot, directional, point), whether a shadow map was obtained, and whether the material has a
 * normal map. Local trackers (bound texture, cull state, current material, current program) skip
 * GL calls that would not change anything. A separate routine draws a depth-primed wireframe
 * overlay, and three wrappers call the main pass with fixed flags.
 */
using System;
using Brivelin.CyMath;
using Tao.Platform.Windows;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Collections;
using Brivelin.MeltaBex.Public;
using Tao.OpenGl;

namespace A
{
	internal partial class OpenGLRenderer: RendererBase
	{
		/// <summary>
		/// Runs the whole base-plus-lights sequence; flatShading selects GL_FLAT and the flat
		/// normal buffer, useTextures falls back to this.P when off, useNormalMaps gates normal-map
		/// programs, and useShadows gates shadow maps.
		/// </summary>
		private void T(ISceneGraph sceneGraph, ICameraNode camera, bool flatShading, bool useTextures, bool useNormalMaps, bool useShadows)
		{
			// Starts with back-face culling on; cullingDisabled mirrors this so later toggles are
			// issued only when a material's TwoSided flag differs from the tracked state.
			Gl.glEnable(Gl.GL_CULL_FACE);
			Gl.glCullFace(Gl.GL_BACK);
			bool cullingDisabled = false;
			Gl.glDisable(Gl.GL_BLEND);
			// The blend function is already ONE,ONE here, but blending stays disabled until the
			// light passes.
			Gl.glBlendFunc(Gl.GL_ONE, Gl.GL_ONE);
			if (flatShading) {
				Gl.glShadeModel(Gl.GL_FLAT);
			} else {
				Gl.glShadeModel(Gl.GL_SMOOTH);
			}
			ITexture boundTexture = null;
			// Ambient is summed as colour times AmbientIntensity over enabled, visible lights with
			// ambient, e.g. white at 0.3 plus pure red at 0.5 gives (0.8, 0.3, 0.3) before
			// Normalize; alpha stays 0. Null entries are skipped, while a non-null item that is
			// not an ILightNode makes the cast throw.
			Color4 ambientColor = new Color4(0d, 0d, 0d, 0d);
			foreach (object item in sceneGraph.Lights) {
				ILightNode light = (ILightNode)item;
				if (light != null) {
					if (light.Enabled && light.Visible && light.HasAmbient) {
						ambientColor.r += light.LightColor.r * light.AmbientIntensity;
						ambientColor.g += light.LightColor.g * light.AmbientIntensity;
						ambientColor.b += light.LightColor.b * light.AmbientIntensity;
					}
				}
			}
			ambientColor.Normalize();
			// currentMaterial null and currentProgram -1 guarantee the first display list sets up
			// its material and program.
			IMaterial currentMaterial = null;
			int currentProgram = -1;
			Color4 diffuseColor = null;
			foreach (IDisplayList displayList in fv) {
				IMaterial material = displayList.Material;
				// Material resolution: a null material becomes the default; then the selection
				// material (only when SelectionMethod is Material) outranks the transparent
				// material, which outranks the highlight material.
				if (material == null) {
					material = SceneManager.DefaultMaterial;
				}
				if (SelectionMethod == SelectionMode.Material && displayList.SceneNode.IsSelected) {
					// The shared selection material takes on the TwoSided flag of the material it
					// replaces, so culling for a selected object still follows that object's own
					// material.
					SceneManager.SelectionMaterial.TwoSided = material.TwoSided;
					material = SceneManager.SelectionMaterial;
				} else if (displayList.SceneNode.IsTransparent) {
					material = SceneManager.TransparentMaterial;
				} else if (displayList.SceneNode.IsHighlighted) {
					material = SceneManager.HighlightMaterial;
				}
				// Only materials with Transparency at most 0.02 are drawn here, e.g. 0.02 is drawn
				// and 0.03 is skipped; skipped surfaces get no base colour and write no depth in
				// this pass.
				if (!(material.Transparency > 0.02d)) {
					// Material set-up runs only when the resolved material is a different
					// reference from the last one drawn.
					if (currentMaterial != material) {
						Color4 baseColor = material.BaseColor;
						if (material.HasTexture) {
							// A textured material without modulation has its base colour replaced
							// by fy before the diffuse intensity is applied.
							if (!material.TextureModulation) {
								baseColor = fy;
							}
						}
						diffuseColor = baseColor * material.DiffuseIntensity;
						if (material.TwoSided != cullingDisabled) {
							if (material.TwoSided) {
								Gl.glDisable(Gl.GL_CULL_FACE);
							} else {
								Gl.glEnable(Gl.GL_CULL_FACE);
							}
							cullingDisabled = material.TwoSided;
						}
						ITexture texture = material.BaseTexture;
						// With textures off or no base texture, this.P is used, and its
						// AlphaChannel decides the program below.
						if (!useTextures || texture == null) {
							texture = this.P;
						}
						// boundTexture is updated only when ic.M returns a non-negative id, so a
						// failed lookup leaves the old binding and is retried at the next material
						// change.
						if (!ReferenceEquals(texture, boundTexture)) {
							int textureId = ic.M(texture);
							if (textureId >= 0) {
								Gl.glActiveTextureARB(Gl.GL_TEXTURE0);
								Gl.glBindTexture(Gl.GL_TEXTURE_2D, textureId);
								boundTexture = texture;
							}
						}
						int program = -1;
						if (texture.AlphaChannel) {
							program = this.P(ref MR, hb, hk, ref DL, ref IL);
						} else {
							program = this.P(ref JR, hb, hj, ref DL, ref XL);
						}
						// The sampler and ambient uniforms are set only when the program switches,
						// because they do not depend on the material; diffuse and emissive are set
						// on every material change.
						if (program != currentProgram) {
							Gl.glUseProgram(program);
							this.T(program, LN.L(19519), 0);
							this.P(program, LN.L(19734), ambientColor);
							currentProgram = program;
						}
						this.P(program, LN.L(19751), diffuseColor);
						this.P(program, LN.L(19778), material.EmissiveColor * material.EmissiveIntensity);
						currentMaterial = material;
					}
					// Each display list loads its scene node's texture transform into the texture
					// matrix.
					Gl.glMatrixMode(Gl.GL_TEXTURE);
					Gl.glLoadIdentity();
					iw = displayList.SceneNode.TextureTransform.Matrix.AsArray;
					Gl.glLoadMatrixd(iw);
					Gl.glMatrixMode(Gl.GL_MODELVIEW);
					// Push and pop wrap the world transform so one display list's transform does
					// not carry over to the next.
					Gl.glPushMatrix();
					iw = displayList.SceneNode.WorldTransform.Matrix.AsArray;
					Gl.glMultMatrixd(iw);
					this.P(displayList, flatShading);
					Gl.glPopMatrix();
				}
			}
			// Light passes add each light's contribution onto the base image with ONE,ONE
			// blending. Depth writes are off, and EQUAL depth lets only the surfaces already in
			// the depth buffer be lit.
			Gl.glEnable(Gl.GL_BLEND);
			Gl.glBlendFunc(Gl.GL_ONE, Gl.GL_ONE);
			Gl.glDepthMask(Gl.GL_FALSE);
			Gl.glDepthFunc(Gl.GL_EQUAL);
			bool transparentDepth = false;
			boundTexture = null;
			ITexture boundNormalMap = null;
			Matrix4 inverseView = null;
			// The inverse view is computed only when shadows are requested; it is read only inside
			// the shadow branch, which also requires useShadows.
			if (useShadows) {
				inverseView = this.GetViewMatrix().Inverse();
			}
			foreach (object item in sceneGraph.Lights) {
				ILightNode light = (ILightNode)item;
				if (light != null) {
					if (light.Enabled && light.Visible && (light.HasPosition || light.HasDirection)) {
						// Uniform locations start at -1 for each light, and GL ignores glUniform
						// calls at location -1.
						int diffuseLocation = -1;
						int textureLocation = -1;
						int specularLocation = -1;
						int shininessLocation = -1;
						int alphaLocation = -1;
						int normalMapLocation = -1;
						int tangentLocation = -1;
						int normalMapGainLocation = -1;
						bool hasShadow = false;
						int shadowTexture = -1;
						// Clearing currentMaterial and currentProgram per light forces the first
						// display list under each light to upload material, program and light
						// uniforms again.
						currentMaterial = null;
						Color4 diffuse = null;
						Color4 specular = null;
						double shininess = 0d;
						ITexture baseTexture = null;
						ITexture normalMap = null;
						double alpha = 1d;
						double normalMapGain = 1d;
						bool materialChanged = false;
						float shadowRange = -1f;
						currentProgram = -1;
						if (useShadows && ib.CanDoShadowMapping) {
							if (light.CastsShadows) {
								Matrix4 shadowProjection = null;
								Matrix4 shadowView = null;
								// A negative id from this.P means no shadow map, and the light is
								// then drawn with the unshadowed programs.
								shadowTexture = this.P(light, sceneGraph, ref shadowProjection, ref shadowView, ref shadowRange);
								if (shadowTexture >= 0) {
									Gl.glActiveTextureARB(Gl.GL_TEXTURE2_ARB);
									// The texture matrix on unit 2 becomes bias times
									// shadowProjection times shadowView times inverseView. An
									// eye-space vertex goes back to world space, into the light's
									// view, through its projection, and is then remapped by
									// translate 0.5 and scale 0.5 so that -1 maps to 0 and 1 maps
									// to 1.
									Gl.glMatrixMode(Gl.GL_TEXTURE);
									Gl.glLoadIdentity();
									// Among lights reaching here, this holds exactly when the
									// light has a direction, so a position-only light skips the
									// bias and projection and uses only the view matrices,
									// matching its cube-map lookup further down.
									if (!light.HasPosition || light.HasDirection) {
										Gl.glTranslated(0.5d, 0.5d, 0.5d);
										Gl.glScaled(0.5d, 0.5d, 0.5d);
										iw = shadowProjection.AsArray;
										Gl.glMultMatrixd(iw);
									}
									iw = shadowView.AsArray;
									Gl.glMultMatrixd(iw);
									iw = inverseView.AsArray;
									Gl.glMultMatrixd(iw);
									Gl.glActiveTextureARB(Gl.GL_TEXTURE0);
									Gl.glMatrixMode(Gl.GL_MODELVIEW);
									hasShadow = true;
									cullingDisabled = false;
								}
							}
						}
						Vector3 lightDirection = null;
						Vector3 lightPosition = null;
						Color4 lightColor = null;
						double spotInnerCosine = 0d;
						double spotOuterCosine = 1d;
						// A spot light gets both a direction and a position in eye space. The
						// outer cosine is cos(CutoffAngle/2) and the inner one is
						// cos(CutoffAngle·(1−CutoffExponent)/2); for example, an angle of π/2 with
						// exponent 0.5 gives about 0.924 inner and 0.707 outer.
						if (light.HasPosition && light.HasDirection) {
							lightDirection = new Vector3(light.Direction);
							lightDirection.TransformDirection(light.WorldTransform.Matrix);
							lightDirection.TransformDirection(this.GetViewMatrix());
							lightDirection.Normalize();
							lightDirection.Invert();
							lightPosition = light.Position.Transformed(light.WorldTransform.Matrix);
							lightPosition.Transform(this.GetViewMatrix());
							spotInnerCosine = System.Math.Cos(light.CutoffAngle * (1d - light.CutoffExponent) / 2d);
							spotOuterCosine = System.Math.Cos(light.CutoffAngle / 2d);
						} else if (light.HasDirection) {
							// A directional light is carried through the node's world matrix and
							// the view matrix, normalised, then inverted; lightPosition stays
							// null, which is what selects the directional programs.
							lightDirection = new Vector3(light.Direction);
							lightDirection.TransformDirection(light.WorldTransform.Matrix);
							lightDirection.TransformDirection(this.GetViewMatrix());
							lightDirection.Normalize();
							lightDirection.Invert();
						} else {
							// A light with only a position keeps lightDirection null and selects
							// the point-light programs.
							lightPosition = new Vector3(light.Position);
							lightPosition.Transform(light.WorldTransform.Matrix);
							lightPosition.Transform(this.GetViewMatrix());
						}
						// Light colour is the light's RGB scaled by Intensity, e.g. (1, 0.5, 0) at
						// intensity 2 gives (2, 1, 0).
						lightColor = new Color4(light.LightColor.r * light.Intensity, light.LightColor.g * light.Intensity, light.LightColor.b * light.Intensity);
						foreach (IDisplayList displayList in fv) {
							IMaterial material = displayList.Material;
							if (material == null) {
								material = SceneManager.DefaultMaterial;
							}
							if (SelectionMethod == SelectionMode.Material && displayList.SceneNode.IsSelected) {
								SceneManager.SelectionMaterial.TwoSided = material.TwoSided;
								material = SceneManager.SelectionMaterial;
							} else if (displayList.SceneNode.IsTransparent) {
								material = SceneManager.TransparentMaterial;
							} else if (displayList.SceneNode.IsHighlighted) {
								material = SceneManager.HighlightMaterial;
							}
							if (currentMaterial != material) {
								Color4 baseColor = material.BaseColor;
								if (material.HasTexture && !material.TextureModulation) {
									baseColor = fy;
								}
								// Shininess is scaled by 128, e.g. 0.25 gives 32, and specular
								// intensity is clamped at 1, so 1.5 acts as 1.
								diffuse = baseColor * material.DiffuseIntensity;
								shininess = material.Shininess * 128d;
								specular = material.SpecularColor * System.Math.Min(1d, material.SpecularIntensity);
								baseTexture = material.BaseTexture;
								if (!useTextures || baseTexture == null) {
									baseTexture = this.P;
								}
								if (!ReferenceEquals(baseTexture, boundTexture)) {
									int textureId = ic.M(baseTexture);
									if (textureId >= 0) {
										Gl.glActiveTextureARB(Gl.GL_TEXTURE0);
										Gl.glBindTexture(Gl.GL_TEXTURE_2D, textureId);
										boundTexture = baseTexture;
									}
								}
								// normalMap is assigned only when normal maps are enabled;
								// otherwise it keeps the null set at the start of each light, so
								// only non-normal-map programs are chosen.
								if (useNormalMaps) {
									normalMap = material.NormalMap;
									// The normal map is rebound on unit 1 only when it changes,
									// and the active unit is returned to 0 afterwards.
									if (normalMap != null && !ReferenceEquals(normalMap, boundNormalMap)) {
										Gl.glActiveTextureARB(Gl.GL_TEXTURE1_ARB);
										int normalMapId = ic.P(normalMap);
										if (normalMapId >= 0) {
											Gl.glActiveTextureARB(Gl.GL_TEXTURE1_ARB);
											Gl.glBindTexture(Gl.GL_TEXTURE_2D, normalMapId);
										}
										Gl.glActiveTextureARB(Gl.GL_TEXTURE0);
									}
									normalMapGain = material.NormalMapGain;
									boundNormalMap = normalMap;
								} else {
									boundNormalMap = null;
								}
								// Transparent materials get alpha = 1 − Transparency, e.g. 0.4
								// gives 0.6. They also switch to a LEQUAL test, because they wrote
								// no depth in the base pass and an EQUAL test would reject them.
								bool state = material.HasTransparency;
								alpha = 1d;
								if (state) {
									alpha = 1d - material.Transparency;
								}
								if (state != transparentDepth) {
									if (state) {
										Gl.glDepthFunc(Gl.GL_LEQUAL);
									} else {
										Gl.glDepthFunc(Gl.GL_EQUAL);
									}
									transparentDepth = state;
								}
								state = material.TwoSided;
								if (state != cullingDisabled) {
									if (state) {
										Gl.glDisable(Gl.GL_CULL_FACE);
									} else {
										Gl.glEnable(Gl.GL_CULL_FACE);
									}
									cullingDisabled = state;
								}
								currentMaterial = material;
								materialChanged = true;
							}
							int program = -1;
							// The twelve programs split by light kind (spot when both vectors are
							// set, directional, point), then by shadow, then by normal map.
							if (lightDirection != null && lightPosition != null) {
								if (hasShadow) {
									if (normalMap != null) {
										program = this.P(ref RR, ha, hw, ref UL, ref TB);
									} else {
										program = this.P(ref LR, gy, hu, ref HL, ref MB);
									}
								} else {
									if (normalMap != null) {
										program = this.P(ref BR, gz, hv, ref QL, ref PB);
									} else {
										program = this.P(ref ZR, gx, ht, ref AL, ref JB);
									}
								}
							} else if (lightDirection != null) {
								if (hasShadow) {
									if (normalMap != null) {
										program = this.P(ref XB, gq, ho, ref gp, ref SL);
									} else {
										program = this.P(ref NB, gm, hm, ref gl, ref VL);
									}
								} else {
									if (normalMap != null) {
										program = this.P(ref IB, go, hn, ref gn, ref FL);
									} else {
										program = this.P(ref OB, gk, hl, ref gj, ref EL);
									}
								}
							} else {
								if (hasShadow) {
									if (normalMap != null) {
										program = this.P(ref SB, gw, hs, ref TL, ref RB);
									} else {
										program = this.P(ref FB, gu, hq, ref gt, ref LB);
									}
								} else {
									if (normalMap != null) {
										program = this.P(ref VB, gv, hr, ref PL, ref BB);
									} else {
										program = this.P(ref EB, gs, hp, ref gr, ref ZB);
									}
								}
							}
							// Light uniforms are uploaded only when the program switches, because
							// they stay fixed for the rest of this light's loop.
							if (currentProgram != program) {
								Gl.glUseProgram(program);
								if (lightDirection != null && lightPosition != null) {
									this.P(program, LN.L(19807), lightDirection);
									this.P(program, LN.L(19824), lightPosition);
									this.P(program, LN.L(19837), light.ConstantAttenuation);
									this.P(program, LN.L(19848), light.LinearAttenuation);
									this.P(program, LN.L(19859), light.QuadraticAttenuation);
									this.P(program, LN.L(19870), spotInnerCosine);
									this.P(program, LN.L(19881), spotOuterCosine);
									if (hasShadow) {
										// The shadow sampler uses unit 2 when a normal map
										// occupies unit 1, and unit 1 otherwise.
										if (normalMap != null) {
											Gl.glActiveTextureARB(Gl.GL_TEXTURE2_ARB);
											Gl.glBindTexture(Gl.GL_TEXTURE_2D, shadowTexture);
											this.T(program, LN.L(19892), 2);
										} else {
											Gl.glActiveTextureARB(Gl.GL_TEXTURE1_ARB);
											Gl.glBindTexture(Gl.GL_TEXTURE_2D, shadowTexture);
											this.T(program, LN.L(19892), 1);
										}
										Gl.glActiveTextureARB(Gl.GL_TEXTURE0);
										this.P(program, LN.L(19911), 0.5d / gd);
									}
								} else {
									if (lightDirection != null) {
										this.P(program, LN.L(19926), lightDirection);
										if (hasShadow) {
											if (normalMap != null) {
												Gl.glActiveTextureARB(Gl.GL_TEXTURE2_ARB);
												Gl.glBindTexture(Gl.GL_TEXTURE_2D, shadowTexture);
												this.T(program, LN.L(19892), 2);
											} else {
												Gl.glActiveTextureARB(Gl.GL_TEXTURE1_ARB);
												Gl.glBindTexture(Gl.GL_TEXTURE_2D, shadowTexture);
												this.T(program, LN.L(19892), 1);
											}
											Gl.glActiveTextureARB(Gl.GL_TEXTURE0);
											this.P(program, LN.L(19911), 0.5d / gd);
										}
									} else {
										this.P(program, LN.L(19824), lightPosition);
										this.P(program, LN.L(19837), light.ConstantAttenuation);
										this.P(program, LN.L(19848), light.LinearAttenuation);
										this.P(program, LN.L(19859), light.QuadraticAttenuation);
										if (hasShadow) {
											// Point-light shadows bind a cube map and pass
											// shadowRange instead of the 0.5/gd value used for
											// spot and directional shadows.
											Gl.glEnable(Gl.GL_TEXTURE_CUBE_MAP);
											if (normalMap != null) {
												Gl.glActiveTextureARB(Gl.GL_TEXTURE2_ARB);
												Gl.glBindTexture(Gl.GL_TEXTURE_CUBE_MAP, shadowTexture);
												this.T(program, LN.L(19892), 2);
											} else {
												Gl.glActiveTextureARB(Gl.GL_TEXTURE1_ARB);
												Gl.glBindTexture(Gl.GL_TEXTURE_CUBE_MAP, shadowTexture);
												this.T(program, LN.L(19892), 1);
											}
											Gl.glActiveTextureARB(Gl.GL_TEXTURE0);
											this.P(program, LN.L(19704), shadowRange);
										}
									}
								}
								this.P(program, LN.L(19734), lightColor);
								// Material uniform locations are looked up again after each
								// program switch, and materialChanged is forced so the new program
								// receives the current material values.
								diffuseLocation = Gl.glGetUniformLocation(program, LN.L(19939));
								textureLocation = Gl.glGetUniformLocation(program, LN.L(19966));
								specularLocation = Gl.glGetUniformLocation(program, LN.L(19991));
								shininessLocation = Gl.glGetUniformLocation(program, LN.L(20020));
								alphaLocation = Gl.glGetUniformLocation(program, LN.L(20039));
								if (normalMap != null) {
									normalMapLocation = Gl.glGetUniformLocation(program, LN.L(20064));
									tangentLocation = Gl.glGetAttribLocation(program, LN.L(20091));
									normalMapGainLocation = Gl.glGetUniformLocation(program, LN.L(20106));
								}
								currentProgram = program;
								materialChanged = true;
							}
							if (materialChanged) {
								Gl.glUniform3f(diffuseLocation, (float)diffuse.r, (float)diffuse.g, (float)diffuse.b);
								// The base texture sampler reads unit 0 and the normal map sampler
								// reads unit 1, matching the bindings above.
								Gl.glUniform1i(textureLocation, 0);
								Gl.glUniform3f(specularLocation, (float)specular.r, (float)specular.g, (float)specular.b);
								Gl.glUniform1f(shininessLocation, (float)shininess);
								Gl.glUniform1f(alphaLocation, (float)alpha);
								if (normalMap != null) {
									Gl.glUniform1i(normalMapLocation, 1);
									Gl.glUniform1f(normalMapGainLocation, (float)normalMapGain);
								}
								materialChanged = false;
							}
							Gl.glMatrixMode(Gl.GL_TEXTURE);
							iw = displayList.SceneNode.TextureTransform.Matrix.AsArray;
							Gl.glLoadMatrixd(iw);
							Gl.glMatrixMode(Gl.GL_MODELVIEW);
							Gl.glPushMatrix();
							iw = displayList.SceneNode.WorldTransform.Matrix.AsArray;
							Gl.glMultMatrixd(iw);
							// The normal-mapped path draws from the buffers this.T returns; if it
							// returns false, the display list is not drawn in this branch. With
							// flatShading, the flat normal buffer is used instead of the smooth
							// one.
							if (useNormalMaps && normalMap != null) {
								int vertexBuffer = 0;
								int normalBuffer = 0;
								int texCoordBuffer = 0;
								int flatNormalBuffer = 0;
								if (this.T(displayList, out vertexBuffer, out normalBuffer, out texCoordBuffer, out flatNormalBuffer)) {
									Gl.glBindBufferARB(Gl.GL_ARRAY_BUFFER_ARB, vertexBuffer);
									Gl.glVertexPointer(3, Gl.GL_FLOAT, 0, (object)null);
									Gl.glBindBufferARB(Gl.GL_ARRAY_BUFFER_ARB, texCoordBuffer);
									Gl.glTexCoordPointer(2, Gl.GL_FLOAT, 0, (object)null);
									Gl.glBindBufferARB(Gl.GL_ARRAY_BUFFER_ARB, flatShading ? flatNormalBuffer : normalBuffer);
									Gl.glNormalPointer(Gl.GL_FLOAT, 0, (object)null);
									float[] tangents = uj(displayList);
									if (tangents != null) {
										Gl.glEnableVertexAttribArray(tangentLocation);
										// The array-buffer binding is reset to 0 so GL reads the
										// tangent pointer from client memory rather than as a
										// buffer offset.
										Gl.glBindBufferARB(Gl.GL_ARRAY_BUFFER_ARB, 0);
										Gl.glVertexAttribPointer(tangentLocation, 3, Gl.GL_FLOAT, 0, 0, tangents);
									}
									// Each face supplies three vertices, so 100 faces draw 300
									// vertices.
									Gl.glDrawArrays(Gl.GL_TRIANGLES, 0, displayList.FaceCount * 3);
									if (tangents != null) {
										Gl.glDisableVertexAttribArray(tangentLocation);
									}
								}
							} else {
								this.P(displayList, flatShading);
							}
							// A ghost is drawn again on top of the current transform. Entries
							// [3,0] to [3,2] of a copy of the inverse world matrix are zeroed,
							// GhostOffset is transformed by that copy, and the model-view is moved
							// by the negated result.
							if (displayList.SceneNode.HasGhost) {
								Matrix4 inverseRotation = new Matrix4(displayList.SceneNode.WorldTransform.InverseMatrix);
								inverseRotation[3, 0] = inverseRotation[3, 1] = inverseRotation[3, 2] = 0d;
								Vector3 ghostOffset = displayList.SceneNode.GhostOffset.Transformed(inverseRotation);
								Gl.glTranslated(-ghostOffset.x, -ghostOffset.y, -ghostOffset.z);
								// The ghost is drawn at half alpha, e.g. 0.6 becomes 0.3, and the
								// alpha is restored before the next display list.
								this.P(program, LN.L(20039), alpha * 0.5d);
								Gl.glDrawArrays(Gl.GL_TRIANGLES, 0, displayList.FaceCount * 3);
								this.P(program, LN.L(20039), alpha);
							}
							Gl.glPopMatrix();
						}
						// After a shadowed light, cube mapping is disabled and unit 2's 2D binding
						// is cleared so the next light starts clean.
						if (hasShadow) {
							Gl.glDisable(Gl.GL_TEXTURE_CUBE_MAP);
							Gl.glActiveTextureARB(Gl.GL_TEXTURE2_ARB);
							Gl.glBindTexture(Gl.GL_TEXTURE_2D, 0);
							Gl.glActiveTextureARB(Gl.GL_TEXTURE0);
						}
					}
				}
			}
			// Restores the defaults the passes changed: LEQUAL depth, depth writes, back culling,
			// no blending and no program; smooth shading is restored only if flat shading was set.
			Gl.glDepthFunc(Gl.GL_LEQUAL);
			Gl.glDepthMask(Gl.GL_TRUE);
			Gl.glEnable(Gl.GL_CULL_FACE);
			Gl.glCullFace(Gl.GL_BACK);
			Gl.glDisable(Gl.GL_BLEND);
			Gl.glUseProgram(0);
			if (flatShading) {
				Gl.glShadeModel(Gl.GL_SMOOTH);
			}
		}
		/// <summary>
		/// Draws a wireframe overlay in two loops over fv. The first loop writes depth only, with
		/// colour writes masked and positive polygon offset pushing the filled depth slightly away
		/// from the viewer, so lines on the same surfaces pass the depth test. The second loop
		/// draws the polygons in line mode with smoothing and alpha blending.
		/// </summary>
		private void ML()
		{
			int program = this.P(ref GB, gg, hg, ref gf, ref YL);
			Gl.glUseProgram(program);
			Gl.glDisable(Gl.GL_TEXTURE_2D);
			Gl.glEnable(Gl.GL_POLYGON_OFFSET_FILL);
			Gl.glPolygonOffset(5f, 0.1f);
			Gl.glPolygonMode(Gl.GL_FRONT_AND_BACK, Gl.GL_FILL);
			Gl.glColorMask(0, 0, 0, 0);
			Gl.glDepthMask(Gl.GL_TRUE);
			foreach (IDisplayList displayList in fv) {
				Gl.glMatrixMode(Gl.GL_MODELVIEW);
				Gl.glPushMatrix();
				Gl.glMultMatrixd(displayList.SceneNode.WorldTransform.Matrix.AsArray);
				this.P(displayList, true);
				Gl.glPopMatrix();
			}
			Gl.glColorMask(1, 1, 1, 1);
			Gl.glPolygonMode(Gl.GL_FRONT_AND_BACK, Gl.GL_LINE);
			Gl.glDisable(Gl.GL_POLYGON_OFFSET_FILL);
			Gl.glEnable(Gl.GL_LINE_SMOOTH);
			Gl.glEnable(Gl.GL_BLEND);
			Gl.glBlendFunc(Gl.GL_SRC_ALPHA, Gl.GL_ONE_MINUS_SRC_ALPHA);
			foreach (IDisplayList displayList in fv) {
				Gl.glMatrixMode(Gl.GL_MODELVIEW);
				Gl.glPushMatrix();
				Gl.glMultMatrixd(displayList.SceneNode.WorldTransform.Matrix.AsArray);
				IMaterial material = displayList.Material;
				if (material == null) {
					material = SceneManager.DefaultMaterial;
				}
				if (SelectionMethod == SelectionMode.Material && displayList.SceneNode.IsSelected) {
					SceneManager.SelectionMaterial.TwoSided = material.TwoSided;
					material = SceneManager.SelectionMaterial;
				} else if (displayList.SceneNode.IsTransparent) {
					material = SceneManager.TransparentMaterial;
				} else if (displayList.SceneNode.IsHighlighted) {
					material = SceneManager.HighlightMaterial;
				}
				Color4 lineColor = material.BaseColor;
				// Materials without colour get white lines with alpha 0, and FixedLines then
				// overrides any colour with FixedLineColor.
				if (!material.HasColor) {
					lineColor.Set(1d, 1d, 1d, 0d);
				}
				if (FixedLines) {
					lineColor = FixedLineColor;
				}
				this.P(program, LN.L(19713), lineColor);
				this.P(displayList, true);
				Gl.glPopMatrix();
			}
			// Fill mode is restored and blending and line smoothing are disabled; the wireframe
			// program is left in use.
			Gl.glPolygonMode(Gl.GL_FRONT_AND_BACK, Gl.GL_FILL);
			Gl.glDisable(Gl.GL_BLEND);
			Gl.glDisable(Gl.GL_LINE_SMOOTH);
		}
		/// <summary>
		/// Flat shading without textures, normal maps or shadows.
		/// </summary>
		private void H(ISceneGraph sceneGraph, ICameraNode camera)
		{
			T(sceneGraph, camera, true, false, false, false);
		}
		/// <summary>
		/// Flat shading with textures, but no normal maps or shadows.
		/// </summary>
		private void U(ISceneGraph sceneGraph, ICameraNode camera)
		{
			T(sceneGraph, camera, true, true, false, false);
		}
		/// <summary>
		/// Smooth shading with textures, but no normal maps or shadows.
		/// </summary>
		private void W(ISceneGraph sceneGraph, ICameraNode camera)
		{
			T(sceneGraph, camera, false, true, false, false);
		}
	}
}
